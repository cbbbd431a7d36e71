/*
 * Holds the period summary: non-cumulative and cumulative totals, credits deducted, withholdings,
 * other deductions and payable amounts, with one M205 and a list of M210 rows. The constructor
 * creates both, so they are non-null on a fresh instance. The totals are stored as set, not
 * computed from M210.
 */
#region

using System;
using System.Collections.Generic;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades
{
    public class MV_M200
    {
        public MV_M200()
        {
            M205 = new MV_M205();
            M210 = new List<MV_M210>();
        }

        public Decimal VL_TOT_CONT_NC_PER { get; set; }
        public Decimal VL_TOT_CRED_DESC { get; set; }
        public Decimal VL_TOT_CRED_DESC_ANT { get; set; }
        public Decimal VL_TOT_CONT_NC_DEV { get; set; }
        public Decimal VL_RET_NC { get; set; }
        public Decimal VL_OUT_DED_NC { get; set; }
        public Decimal VL_CONT_NC_REC { get; set; }
        public Decimal VL_TOT_CONT_CUM_PER { get; set; }
        public Decimal VL_RET_CUM { get; set; }
        public Decimal VL_OUT_DED_CUM { get; set; }
        public Decimal VL_CONT_CUM_REC { get; set; }
        public Decimal VL_TOT_CONT_REC { get; set; }
        public MV_M205 M205 { get; set; }
        public List<MV_M210> M210 { get; set; }
    }
}
