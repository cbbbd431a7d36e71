/*
 * Holds one adjustment to a contribution amount, tied to a contribution code.
 */
#region

using Evvavex.Util;
using System;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades
{
    public class MV_M220
    {
        private string _codigoContribuicao;
        public String CodigoContribuicao
        {
            // IND_AJ is a plain Int32 here, unlike the enum used in MV_M110 and MV_M510. The code
            // reads back padded to two digits, e.g. 7 as "07", while null or empty is returned
            // unchanged.
            get
            {
                if (!String.IsNullOrEmpty(_codigoContribuicao))
                    return _codigoContribuicao.Int().ToString("00");
                else
                    return _codigoContribuicao;
            }
            set => _codigoContribuicao = value;
        }

        public Int32 IND_AJ { get; set; }
        public Decimal VL_AJ { get; set; }
        public String COD_AJ { get; set; }
        public String NUM_DOC { get; set; }
        public String DESCR_AJ { get; set; }
        public String DT_REF { get; set; }
    }
}
