/*
 * Order list result paired with pagination from the x-pagination header. The constructor starts
 * Orders as an empty list, not null.
 */
using Jalritor.Integracoes.ECommerces.Entidades;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Vnda.Model
{
    class GetOrders
    {
        public GetOrders()
        {
            Orders = new List<OrdersResponse>();
        }

        public List<OrdersResponse> Orders { get; set; }
        public Pagination Pagination { get; set; }
    }
}
