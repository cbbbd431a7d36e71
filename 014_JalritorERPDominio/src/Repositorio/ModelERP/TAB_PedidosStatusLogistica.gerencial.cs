// Member of TAB_PedidosStatusLogistica that the expeditions' query (ConsultarExpedicao) reads as the
// expedition's logistics status; the map leaves it to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_PedidosStatusLogistica
    {
        public string Descricao { get; set; }
    }
}
