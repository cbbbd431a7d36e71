/*
 * Payment methods offered on a pre-sale, numbered 1 to 5: cash, cheque, card, boleto and deferred
 * payment.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoPreVendaFormasPagamento
    {
        [Description("Dinheiro")]
        Dinheiro = 1,
        [Description("Cheque")]
        Cheque = 2,
        [Description("Cartão")]
        Cartao = 3,
        [Description("Boleto")]
        Boleto = 4,
        [Description("À Prazo")]
        APrazo = 5
    }
}
