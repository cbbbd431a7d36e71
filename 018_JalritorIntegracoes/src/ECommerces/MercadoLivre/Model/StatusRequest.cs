/*
 * Body carrying only a status string.
 */
namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Model
{
    internal class StatusRequest
    {
        public string status { get; set; }
    }
}
