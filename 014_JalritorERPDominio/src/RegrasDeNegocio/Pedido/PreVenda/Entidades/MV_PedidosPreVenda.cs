/*
 * Input for GravarPedidosPreVenda, where a Cod above zero means an existing row.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PreVenda.Entidades
{
    public class MV_PedidosPreVenda
    {
        public int Cod { get; set; }
        public int CodPedidos { get; set; }
        public int CodPreVenda { get; set; }

        public MV_PedidosPreVenda() { }
    }
}
