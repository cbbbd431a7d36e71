/*
 * Search result body. results holds the products, each with its variants, and both lists start
 * empty. Vnda maps the product id to both its code and its SKU.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Vnda.Model
{
    class ProductsResponse
    {
        public ProductsResponse()
        {
            results = new List<Products>();
        }
        public List<Products> results { get; set; }
    }
    class Products
    {
        public Products()
        {
            variants = new List<VariantResponse>();
        }
        public string id { get; set; }
        public string name { get; set; }
        public List<VariantResponse> variants { get; set; }
    }
}
