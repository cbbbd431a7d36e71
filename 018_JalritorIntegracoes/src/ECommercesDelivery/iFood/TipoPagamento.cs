/*
 * Payment kinds numbered 0 through 8. Each has an uppercase Description attribute that can be read
 * through System.ComponentModel.
 */
using System.ComponentModel;

namespace Jalritor.Integracoes.ECommercesDelivery.iFood
{
    public enum TipoPagamento
    {
        /// <summary>
        /// Numbering starts at zero, so default(TipoPagamento) is ValeRefeicao.
        /// </summary>
        [Description("VALE REFEICAO")]
        ValeRefeicao = 0,

        [Description("CARTAO OFFLINE")]
        CartaoOffline = 1,

        [Description("VOUCHER")]
        Voucher = 2,

        [Description("CARTAO ONLINE")]
        CartaoOnline = 3,

        [Description("DINHEIRO")]
        Dinheiro = 4,

        [Description("DESCONTO")]
        Desconto = 5,

        [Description("APP ONLINE")]
        AppOnline = 6,

        [Description("VALE REFEICAO ONLINE")]
        ValeRefeicaoOnline = 7,

        [Description("CHEQUE")]
        Cheque = 8
    }
}
