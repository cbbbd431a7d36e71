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
            Linx = 4,
            [Description("PayGo")]
            PayGo = 5,
            [Description("Ppbanrisul")]
            Ppbanrisul = 6,
            [Description("Cielo")]
            Cielo = 7,
            [Description("Ciotef")]
            Ciotef = 8,
            [Description("ZooP")]
            ZooP = 9,
            [Description("Shipay")]
            Shipay = 10,
            [Description("Getnet")]
            Getnet = 11,
            [Description("Stone")]
            Stone = 12,
            [Description("TEF Dual")]
            TEFDual = 13,
            [Description("Control iD")]
            ControlID = 14,
            [Description("Sem TEF")]
            SemTEF = -1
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
