namespace Jalritor.Integracoes.ECommercesDelivery.AnotaAi
{
    /// <summary>
    /// Payment method of an Anota Aí order: card, money, or any other code (card paid offline).
    /// </summary>
    public enum TipoPagamento
    {
        Dinheiro = 0,
        Cartao = 1,
        CartaoOffline = 2
    }
}
