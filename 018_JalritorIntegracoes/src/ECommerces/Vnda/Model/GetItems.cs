/*
 * Product search body plus pagination read from the x-pagination header.
 */
namespace Jalritor.Integracoes.ECommerces.Vnda.Model
{
    class GetItems
    {
        public ProductsResponse Products { get; set; }
        public Pagination Pagination { get; set; }
    }
}
