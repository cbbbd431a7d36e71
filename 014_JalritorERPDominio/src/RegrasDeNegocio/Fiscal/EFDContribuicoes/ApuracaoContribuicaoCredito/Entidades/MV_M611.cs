/*
 * Carries a contribution code and a cooperative-type indicator with its base and exclusion
 * amounts. It is attached to MV_M610 through its M611 property, and its code getter pads to two
 * digits in the same way.
 */
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades
{
    public class MV_M611
    {
        private string _codigoContribuicao;

        public string CodigoContribuicao
        {
            get
            {
                // A non-empty code is read through ConversorHelper.Int and formatted "00"; null or
                // empty passes through unchanged.
                if (!string.IsNullOrEmpty(_codigoContribuicao))
                    return ConversorHelper.Int(_codigoContribuicao).ToString("00");
                else return _codigoContribuicao;
            }
            set { _codigoContribuicao = value; }
        }
        public string IND_TIP_COOP { get; set; }
        public decimal VL_BC_CONT_ANT_EXC_COOP { get; set; }
        public decimal VL_EXC_COOP_GER { get; set; }
        public decimal VL_EXC_ESP_COOP { get; set; }
        public decimal VL_BC_CONT { get; set; }
    }
}
