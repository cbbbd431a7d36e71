/*
 * Query filters for fetching orders: order code, optional date range and last-change date, status,
 * page size and page number, e-commerce code and PedidoCodigoRastreioSIGEP. Nullable dates let a
 * filter stay unset.
 */
using System;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class PedidoFiltros
    {
        public string CodigoPedido { get; set; }

        public DateTime? DataInicial { get; set; }
        public DateTime? DataFinal { get; set; }
        public string Status { get; set; }

        public int RegistrosPorPagina { get; set; }
        public int PaginaCorrente { get; set; }

        public int CodECommerce { get; set; }
        public int PedidoCodigoRastreioSIGEP { get; set; }
        public DateTime? DataUltimaAlteracao { get; set; }
    }
}
