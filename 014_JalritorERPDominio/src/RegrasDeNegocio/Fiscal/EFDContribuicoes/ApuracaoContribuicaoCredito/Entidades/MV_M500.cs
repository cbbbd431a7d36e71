/*
 * Holds one credit row with its base, rate, credit, adjustments, deferred, available, used and
 * remaining amounts. Detail rows go in M505 and adjustment rows in M510. Values are stored as
 * given, not derived from the children.
 */
#region

using System;
using System.Collections.Generic;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades
{
    public class MV_M500
    {
        public Int32 IND_CRED_ORI { get; set; } = 0;

        public Int32 IND_DESC_CRED { get; set; } = 0;

        /// <summary>
        /// Both child lists start empty. Each MV_M505 also builds its own M510 list, separate from
        /// this one.
        /// </summary>
        public MV_M500()
        {
            M505 = new List<MV_M505>();
            M510 = new List<MV_M510>();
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
        public List<MV_M505> M505 { get; set; }
        public List<MV_M510> M510 { get; set; }
    }
}
