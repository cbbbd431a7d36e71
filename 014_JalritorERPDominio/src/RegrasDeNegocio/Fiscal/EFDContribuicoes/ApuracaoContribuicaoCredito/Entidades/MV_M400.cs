/*
 * Holds revenue rows grouped by CST. Each MV_M400 carries a total, an account and complement text,
 * plus a list of MV_M410 detail rows by revenue nature. Both types pad a non-empty CST to two
 * digits on read, e.g. 4 as "04", and keep the raw text on write.
 */
#region

using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Data.SqlClient;
using Jalritor.Util;
using Evvavex.Util;

#endregion


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades
{
    public class MV_M400
    {
        String _CST;

        /// <summary>
        /// MV_M410 starts as an empty list, so details can be added right after construction.
        /// </summary>
        public MV_M400()
        {
            this.MV_M410 = new List<MV_M410>();
        }

        public String CST
        {
            get
            {
                if (!String.IsNullOrEmpty(_CST))
                    return _CST.Int().ToString("00");
                else
                    return _CST;

            }
            set
            {
                _CST = value;
            }
        }

        public Decimal VL_TOT_REC { get; set; }
        public String COD_CTA { get; set; }
        public String DESC_COMPL { get; set; }

        public List<MV_M410> MV_M410
        {
            get; set;
        }
    }

    /// <summary>
    /// Nothing here ties the sum of the details' VL_REC to the parent's VL_TOT_REC.
    /// </summary>
    public class MV_M410
    {

        public String NAT_REC { get; set; }
        public Decimal VL_REC { get; set; }
        public String COD_CTA { get; set; }
        public String DESC_COMPL { get; set; }

        String _CST;

        public String CST
        {
            get
            {
                if (!String.IsNullOrEmpty(_CST))
                    return _CST.Int().ToString("00");
                else
                    return _CST;

            }
            set
            {
                _CST = value;
            }
        }
    }
}
