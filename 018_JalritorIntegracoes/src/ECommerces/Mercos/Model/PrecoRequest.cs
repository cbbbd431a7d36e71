/*
 * One entry of the batch price body: price, price table and product.
 */
namespace Jalritor.Integracoes.ECommerces.Mercos.Model
{
    internal class PrecoRequest
    {
        public decimal preco { get; set; }
        public int tabela_id { get; set; }
        public int produto_id { get; set; }
    }
}
