/*
 * Listing reply that Catalogo reads after its PUT to items: id, listing type, status and
 * variations, with the list empty when the key is absent.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Model
{
    internal class ProductResponse
    {
        public ProductResponse()
        {
            variations = new List<CategoryAttributes.Variation>();
        }

        public string id { get; set; }
        public string listing_type_id { get; set; }
        public string status { get; set; }
        public List<CategoryAttributes.Variation> variations { get; set; }
    }
}
