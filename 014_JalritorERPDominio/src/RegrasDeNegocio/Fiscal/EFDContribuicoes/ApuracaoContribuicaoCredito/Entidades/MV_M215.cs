/*
 * Holds one adjustment to a contribution base: a direction byte, amount, code, document,
 * description, reference date text, account, CNPJ and extra information. The same shape is
 * repeated in MV_M615.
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
    public class MV_M215
    {
        public Byte IND_AJ_BC { get; set; }
        public Decimal VL_AJ_BC { get; set; }
        public String COD_AJ_BC { get; set; }
        public String NUM_DOC { get; set; }
        public String DESCR_AJ_BC { get; set; }
        public String DT_REF { get; set; }
        public String COD_CTA { get; set; }
        public String CNPJ { get; set; }
        public String INFO_COMPL { get; set; }
    }
}
