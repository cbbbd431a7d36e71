/*
 * Pairs a list-view row index with that row's cost-centre values; the print and report models hold
 * lists of these.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CentrosCusto.Entidades;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Entidades
{
    public class MV_CentrosCustoGridView
    {
        public int ListViewDataItemIndex { get; set; }
        public List<MV_CentrosCusto> ValoresCentrosCusto { get; set; }
    }
}
