using System.ComponentModel;

namespace Jalritor.Integracoes.ECommercesDelivery
{
    /// <summary>
    /// Whether the card brand of a delivery payment is used for credit or debit.
    /// </summary>
    public enum TipoBandeiraCartao
    {
        [Description("Crédito")]
        Credito = 0,
        [Description("Débito")]
        Debito = 1
    }
}
