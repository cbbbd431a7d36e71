/*
 * Kinds of goods movement with explicit values 0 to 11. Each number is fixed, so reordering the
 * members keeps every member's numeric value.
 */
namespace Jalritor.Integracoes.Agrotoxicos.Entidades
{
    public enum TipoOperacao
    {
        CompraMercadorias = 0,
        CompraEntregaFutura = 1,
        RemessaCompraFutura = 2,
        VendaMercadorias = 3,
        VendaEntregaFutura = 4,
        RemessaEntregaFutura = 5,
        Transferencia = 6,
        ConsumoProprio = 7,
        DevolucaoNotaOrigem = 8,
        DevolucaoRemessaEntregaFutura = 9,
        DevolucaoCompraVendaEntregaFutura = 10,
        Bonificacao = 11
    }
}
