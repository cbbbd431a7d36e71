/*
 * Pairs a list-view row index with the list of cost-centre values that belong to that row.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CentrosCusto.Entidades;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Entidades
{
    public class MV_CentrosCustoItens
    {
        public int ListViewDataItemIndex { get; set; }
        public List<MV_CentrosCusto> ValoresCentrosCusto { get; set; }
    }
}
