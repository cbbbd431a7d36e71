/*
 * Model type carrying a single error text in its Error property.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model
{
    public class ErroResponse
    {
        public string Error { get; set; }
    }
}
