/*
 * Groups the grid rows with their totals so both travel together as one result.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.ConciliadorasCartoesExtratos.Entidades
{
    public class Extrato
    {
        public List<DadosGrid> DadosGrid { get; set; }
        public TotaisGrid TotaisGrid { get; set; }
    }
}
