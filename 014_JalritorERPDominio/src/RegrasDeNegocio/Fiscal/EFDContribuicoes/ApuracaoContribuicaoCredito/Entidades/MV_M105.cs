/*
 * Holds one detail row behind a credit: code, rate, base nature, CST, total, cumulative,
 * non-cumulative and used bases, quantity bases and a description. CST here is stored and returned
 * exactly as given, with no two-digit padding.
 */
#region

using System;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades
{
    public class MV_M105
    {
        public Int32 COD_CRED { get; set; }
        public Decimal ALIQ_PIS { get; set; }
        public String NAT_BC_CRED { get; set; }
        public String CST { get; set; }
        public Decimal VL_BC_PIS_TOT { get; set; }
        public Decimal VL_BC_PIS_CUM { get; set; }
        public Decimal VL_BC_PIS_NC { get; set; }
        public Decimal VL_BC_PIS { get; set; }

        public Decimal QUANT_BC_PIS_TOT
        {
            get; set;
        }

        public Decimal QUANT_BC_PIS
        {
            get; set;
        }

        public String DESC_CRED { get; set; }
    }
}
