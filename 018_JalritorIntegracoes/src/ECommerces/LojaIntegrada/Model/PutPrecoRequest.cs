/*
 * Body built by Preco.Put, which sets cheio and also sets promocional when it is positive.
 */
namespace Jalritor.Integracoes.ECommerces.LojaIntegrada.Model
{
    internal class PutPrecoRequest
    {
        public decimal cheio { get; set; }
        public decimal custo { get; set; }
        public decimal promocional { get; set; }
    }
}
