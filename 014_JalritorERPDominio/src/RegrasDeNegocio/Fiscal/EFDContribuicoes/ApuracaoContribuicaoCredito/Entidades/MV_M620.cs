/*
 * Describes one adjustment line kept in MV_M610.M620: an integer indicator, the amount, a code, a
 * document number, a description and a reference date held as text. The code getter pads to two
 * digits like its siblings.
 */
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades
{
    public class MV_M620
    {
        private string _codigoContribuicao;

        public string CodigoContribuicao
        {
            get
            {
                if (!string.IsNullOrEmpty(_codigoContribuicao))
                    return ConversorHelper.Int(_codigoContribuicao).ToString("00");
                else return _codigoContribuicao;
            }
            set { _codigoContribuicao = value; }
        }
        public int IND_AJ { get; set; }
        public decimal VL_AJ { get; set; }
        public string COD_AJ { get; set; }
        public string NUM_DOC { get; set; }
        public string DESCR_AJ { get; set; }
        /// <summary>
        /// DT_REF is a string, so no date parsing or format checking happens here.
        /// </summary>
        public string DT_REF { get; set; }
    }
}
