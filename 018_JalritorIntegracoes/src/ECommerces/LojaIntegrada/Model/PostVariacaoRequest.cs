/*
 * Request body for a variation, carrying only its name.
 */
namespace Jalritor.Integracoes.ECommerces.LojaIntegrada.Model
{
    internal class PostVariacaoRequest
    {
        public string nome { get; set; }
    }
}
