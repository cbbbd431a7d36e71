/*
 * Order list reply: totalObjects plus the Order entries in response.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Hub2b.Model
{
    class OrdersList
    {
        public int totalObjects { get; set; }
        public List<Order> response { get; set; }
    }
}
