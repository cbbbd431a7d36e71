/*
 * Wraps a single paymentMethods object under that key.
 */
namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Model
{
    public class PaymentMethodsResponse
    {
        public PaymentMethods paymentMethods { get; set; }
    }
}
