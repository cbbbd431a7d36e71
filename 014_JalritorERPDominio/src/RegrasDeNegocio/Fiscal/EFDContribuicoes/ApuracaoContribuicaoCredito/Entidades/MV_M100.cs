/*
 * Holds one credit row with its base, rate, credit, adjustments, deferred, available, used and
 * remaining amounts. Detail rows go in M105 and adjustment rows in M110. Values are stored as
 * given, not derived from the children.
 */
#region

using System;
using System.Collections.Generic;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades
{
    public class MV_M100
    {
        public Int32 IND_CRED_ORI { get; set; } = 0;

        public Int32 IND_DESC_CRED { get; set; } = 0;

        /// <summary>
        /// Both child lists start empty rather than null, so detail and adjustment rows can be
        /// added right after construction.
        /// </summary>
        public MV_M100()
        {
            M105 = new List<MV_M105>();
            M110 = new List<MV_M110>();
        }

        public Int32 COD_CRED { get; set; }
        public Decimal VL_BC { get; set; }
        public Decimal ALIQ { get; set; }
        public Decimal QUANT_BC { get; set; }
        public Decimal ALIQ_QUANT { get; set; }

        public Decimal VL_CRED
        {
            get; set;
        }

        public Decimal VL_AJUS_ACRES { get; set; }
        public Decimal VL_AJUS_REDUC { get; set; }

        public Decimal VL_CRED_DIF
        {
            get; set;
        }

        public Decimal VL_CRED_DISP { get; set; }
        public Decimal VL_CRED_DESC { get; set; }
        public Decimal SLD_CRED { get; set; }
        public List<MV_M105> M105 { get; set; }
        public List<MV_M110> M110 { get; set; }
    }
}
