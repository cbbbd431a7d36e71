/*
 * A plain mutable holder for one retention row: two text fields and five decimal amounts, with no
 * validation or derived values.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades
{
    public class MV_1300
    {
        public string IND_NAT_RET { get; set; }
        public string PR_REC_RET { get; set; }
        public decimal VL_RET_APU { get; set; }
        public decimal VL_RET_DED { get; set; }
        public decimal VL_RET_PER { get; set; }
        public decimal VL_RET_DCOMP { get; set; }
        public decimal SLD_RET { get; set; }
    }
}
