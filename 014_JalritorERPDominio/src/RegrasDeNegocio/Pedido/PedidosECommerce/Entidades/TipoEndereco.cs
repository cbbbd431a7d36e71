/*
 * Internal address choice: Principal at 0, which is the default, or ClienteEndereco at 1.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosECommerce.Entidades
{
    internal enum TipoEndereco
    {
        Principal = 0,
        ClienteEndereco = 1
    }
}
