/*
 * Enumerations for payment methods, customer kinds and access modes.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum FormaPagamento
    {
        [Description("Dinheiro")]
        Dinheiro = 1,
        [Description("Cheque")]
        Cheque = 2,
        [Description("Cartão")]
        Cartao = 3,
        [Description("Boleto")]
        Boleto = 4,
        [Description("A Prazo")]
        APrazo = 5
    }

    public enum TipoCliente
    {
        Todos = 0,
        Cliente = 1,
        Fornecedor = 2,
        Transpostador = 3
    }

    public enum FormaAcesso
    {
        /// <summary>
        /// Char values store the character code, so Interno is 73 and Externo is 69; Internet
        /// equals Externo.
        /// </summary>
        Interno = 'I',
        Externo = 'E',

        // names the callers use
        Internet = Externo
    }

}
