// A member of TAB_PedidosStatus that the customer portal's order queries and the e-commerce order
// update read, written from those users; the map leaves it to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_PedidosStatus
    {
        public string Descricao { get; set; }
    }
}
