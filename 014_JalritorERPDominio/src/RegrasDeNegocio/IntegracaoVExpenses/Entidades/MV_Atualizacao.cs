/*
 * Data holder for a set of expense numbers together with one chart-of-accounts code, one
 * cost-center code and one sub-cost-center code, each paired with its description text.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoVExpenses.Entidades
{
    public class MV_Atualizacao
    {
        public List<int> Numeros { get; set; }
        public int CodPlanoContas { get; set; }
        public string PlanoContas { get; set; }
        public int CodCentroCustos { get; set; }
        public string CentroCustos { get; set; }
        public int CodCentrosSubCentrosCusto { get; set; }
        public string CentrosSubCentrosCusto { get; set; }
    }
}
