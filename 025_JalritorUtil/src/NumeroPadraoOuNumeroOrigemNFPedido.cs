/*
 * Which order number to use: the standard one, the origin one, or Ambos for both.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum NumeroPadraoOuNumeroOrigemNFPedido
    {
        [Description("Número Padrão")]
        NumeroPedidoPadrao = 1,

        [Description("Número Origem")]
        NumeroPedidoOrigem = 2,

        [Description("Ambos")]
        Ambos = 3
    }
}
