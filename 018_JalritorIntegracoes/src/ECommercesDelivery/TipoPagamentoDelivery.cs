using System.ComponentModel;

namespace Jalritor.Integracoes.ECommercesDelivery
{
    /// <summary>
    /// How a delivery order is paid: cash, card machine taken to the customer, or paid online on the platform.
    /// </summary>
    public enum TipoPagamentoDelivery
    {
        [Description("Forma não definida")]
        FormaNaoDefinida = 0,
        [Description("Dinheiro")]
        Dinheiro = 1,
        [Description("Maquininha")]
        Maquininha = 2,
        [Description("Pago online")]
        PagoOnline = 3
    }
}
