namespace Jalritor.Integracoes.ECommercesDelivery.DeliveryMuch
{
    /// <summary>
    /// Payment method of a Delivery Much order (machine, money or online). Cash is 0: the order
    /// import names a payment "Dinheiro" by that number.
    /// </summary>
    public enum TipoPagamento
    {
        Dinheiro = 0,
        Maquininha = 1,
        Online = 2
    }
}
