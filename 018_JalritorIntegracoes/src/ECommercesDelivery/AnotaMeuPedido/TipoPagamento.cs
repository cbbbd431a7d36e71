namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido
{
    /// <summary>
    /// Payment method code of an Anota Meu Pedido order (tipo_pagamento): cash, or the card
    /// machine taken to the customer.
    /// </summary>
    public enum TipoPagamento
    {
        Dinheiro = 1,
        Maquininha = 2
    }
}
