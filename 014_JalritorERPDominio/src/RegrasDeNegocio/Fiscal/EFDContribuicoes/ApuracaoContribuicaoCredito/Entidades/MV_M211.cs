/*
 * Holds one row tied to a contribution code: IND_TIP_COOP, the base before exclusions, two
 * exclusion amounts and the resulting base, all set by callers.
 */
#region

using Evvavex.Util;
using System;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades
{
    public class MV_M211
    {
        private string _codigoContribuicao;
        public String CodigoContribuicao
        {
            // Follows the same read rule as MV_M210: a non-empty code comes back padded to two
            // digits through Int(), while null or empty comes back as stored.
            get
            {
                if (!String.IsNullOrEmpty(_codigoContribuicao))
                    return _codigoContribuicao.Int().ToString("00");
                else
                    return _codigoContribuicao;
            }
            set => _codigoContribuicao = value;
        }

        public String IND_TIP_COOP { get; set; }

        public Decimal VL_BC_CONT_ANT_EXC_COOP
        {
            get; set;
        }

        public Decimal VL_EXC_COOP_GER { get; set; }

        public Decimal VL_EXC_ESP_COOP
        {
            get; set;
        }

        public Decimal VL_BC_CONT { get; set; }
    }
}
