using System.ComponentModel;

namespace Jalritor.TEF
{
    public class Enumerados
    {
        /// <summary>
        /// Values are explicit and not contiguous, so new members need their own fixed number
        /// rather than the next one in sequence.
        /// </summary>
        public enum TipoTEF
        {
            [Description("Outros")]
            Outros = 0,
            [Description("Sitef")]
            Sitef = 1,
            [Description("Auttar/Getnet")]
            Auttar_Getnet = 2,
            [Description("Linx")]
            Linx = 4
        }

        public enum StatusConfirmacao
        {
            NaoRequerConfimarcao,
            RequerConfirmacao
        }

        /// <summary>
        /// Credito is the default value, so a transaction whose type was never set reads as credit.
        /// </summary>
        public enum TipoCartao
        {
            Credito,
            Debito,
            Voucher
        }
    }
}
