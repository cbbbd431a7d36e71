/*
 * Carries the values of one automatic CTE posting routine to
 * GravarRotinasAutomaticasLancamentoCte, where a Cod above zero selects an update instead of an
 * insert.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.LancamentoCte.Entidade
{
    public class MV_LancamentoCte
    {
        public int Cod { get; set; }
        public int CodFuncionario { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public int CodPlanoContas { get; set; }
        public int DiasVencimento { get; set; }
        public string ExpressaoCrontab { get; set; }
        public int FormaRateioCTE { get; set; }
    }
}
