/*
 * Holds one detail row behind a credit: code, rate, base nature, CST, total, cumulative,
 * non-cumulative and used bases, quantity bases and a description. CST is kept as given, unpadded.
 */
#region

using System;
using System.Collections.Generic;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades
{
    public class MV_M505
    {
        /// <summary>
        /// Unlike MV_M105, this row owns an M510 list, created empty here and distinct from the
        /// parent MV_M500's list.
        /// </summary>
        public MV_M505()
        {
            M510 = new List<MV_M510>();
        }

        public Int32 COD_CRED { get; set; }
        public Decimal ALIQ_COFINS { get; set; }
        public String NAT_BC_CRED { get; set; }
        public String CST { get; set; }
        public Decimal VL_BC_COFINS_TOT { get; set; }
        public Decimal VL_BC_COFINS_CUM { get; set; }
        public Decimal VL_BC_COFINS_NC { get; set; }
        public Decimal VL_BC_COFINS { get; set; }

        public Decimal QUANT_BC_COFINS_TOT
        {
            get; set;
        }

        public Decimal QUANT_BC_COFINS
        {
            get; set;
        }

        public String DESC_CRED { get; set; }
        public List<MV_M510> M510 { get; set; }
    }
}
