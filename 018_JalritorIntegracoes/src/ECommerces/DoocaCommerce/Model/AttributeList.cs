/*
 * A page of attributes from the attributes endpoint, with pagination metadata.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.DoocaCommerce.Model
{
    class AttributeList
    {
        public List<Datum> data { get; set; }
        public Meta meta { get; set; }
    }
}
