/*
 * One page of order results: totals, page number, page size and the orders, with ListaPedidos
 * created empty so it starts non-null.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class PedidoRetorno
    {
        public PedidoRetorno()
        {
            this.ListaPedidos = new List<Pedido>();
        }

        public int TotalPedidos { get; set; }
        public int Pagina { get; set; }
        public int RegistrosPorPagina { get; set; }
        public List<Pedido> ListaPedidos { get; set; }
        public int TotalPedidosEcommerce { get; set; }
    }
}
