// Members of TAB_PedidosStatus that the sales goals importer, the customer portal's order queries and the
// e-commerce order update read (the name of an order status); the map leaves them to EF's conventions (a
// column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_PedidosStatus
    {
        public string Descricao { get; set; }
    }
}
