namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido
{
    /// <summary>
    /// State of an order's online payment through PagSeguro (pagseguro_status), by PagSeguro's
    /// transaction status codes.
    /// </summary>
    public enum StatusPedidoPagSeguro
    {
        AguardandoPagamento = 1,
        EmAnalise = 2,
        Paga = 3,
        Disponivel = 4,
        EmDisputa = 5,
        Devolvida = 6,
        Cancelada = 7
    }
}
