// Members of TAB_PedidosStatus that the sales goals importer reads (the name of an order status),
// written from that user; the map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_PedidosStatus
    {
        public string Descricao { get; set; }
    }
}
