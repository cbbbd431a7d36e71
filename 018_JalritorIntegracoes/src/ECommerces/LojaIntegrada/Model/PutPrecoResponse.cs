/*
 * Reply parsed by Preco.Put after each price update, echoing the three price values and the
 * product reference.
 */
namespace Jalritor.Integracoes.ECommerces.LojaIntegrada.Model
{
    internal class PutPrecoResponse
    {
        public decimal cheio { get; set; }
        public decimal custo { get; set; }
        public int id { get; set; }
        public string produto { get; set; }
        public decimal promocional { get; set; }
        public string resource_uri { get; set; }
    }
}
