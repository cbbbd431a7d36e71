/*
 * Paged list of listing ids as plain strings; results starts empty when the key is absent.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Model
{
    internal class ProductsResponse
    {
        public ProductsResponse()
        {
            results = new List<string>();
        }

        public Paging paging { get; set; }
        public List<string> results { get; set; }
    }
}
