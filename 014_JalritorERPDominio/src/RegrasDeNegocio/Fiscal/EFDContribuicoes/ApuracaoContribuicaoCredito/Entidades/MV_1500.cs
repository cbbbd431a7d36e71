/*
 * Holds one row of credit figures for an origin period, with the same properties and the same
 * origin default as MV_1100. It is a separate type, so MV_Apuracao can keep its _1500 list apart
 * from _1100. Every value is stored as set, and nothing here derives the closing balance from the
 * others.
 */
#region

using System;
using System.Data.Common;
using System.Data.SqlClient;
using Jalritor.Util;
using Evvavex.Util;

#endregion


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades
{
    public class MV_1500
    {
        public String PER_APU_CRED { get; set; }
        /// <summary>
        /// Starts as "01" on each new instance; callers must overwrite it for any other origin.
        /// </summary>
        public String ORIG_CRED { get; set; } = "01";
        public Int32 COD_CRED { get; set; }
        public Decimal VL_CRED_APU { get; set; }

        public Decimal VL_CRED_EXT_APU
        {
            get; set;
        }

        public Decimal VL_TOT_CRED_APU { get; set; }
        public Decimal VL_CRED_DESC_PA_ANT { get; set; }

        public Decimal VL_CRED_PER_PA_ANT
        {
            get; set;
        }

        public Decimal VL_CRED_DCOMP_PA_ANT
        {
            get; set;
        }

        public Decimal SD_CRED_DISP_EFD { get; set; }
        public Decimal VL_CRED_DESC_EFD { get; set; }

        public Decimal VL_CRED_PER_EFD
        {
            get; set;
        }

        public Decimal VL_CRED_DCOMP_EFD
        {
            get; set;
        }

        public Decimal VL_CRED_TRANS
        {
            get; set;
        }

        public Decimal VL_CRED_OUT
        {
            get; set;
        }

        public Decimal SLD_CRED_FIM { get; set; }
    }
}
