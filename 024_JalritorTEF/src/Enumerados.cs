using System.ComponentModel;

namespace Jalritor.TEF
{
    public class Enumerados
    {
        /// <summary>
        /// Values are explicit. The PDV keeps its settings screen's choice (0 Accipiens, 1 Padrão,
        /// 2 Sitef, 3 Auttar/Getnet, 4 Linx) and compares it with these members, so a member named
        /// after another TEF shares the number of the choice or transaction type it stands for.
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
            PayGo = 1,
            [Description("Ppbanrisul")]
            Ppbanrisul = 2,
            [Description("Cielo")]
            Cielo = 4,
            [Description("Ciotef")]
            Ciotef = 1,
            [Description("ZooP")]
            ZooP = 2,
            [Description("Shipay")]
            Shipay = 4,
            [Description("Getnet")]
            Getnet = 2,
            [Description("Stone")]
            Stone = 3,
            [Description("TEF Dual")]
            TEFDual = 3,
            [Description("Control iD")]
            ControlID = 0,
            [Description("Sem TEF")]
            SemTEF = 0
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
