// The order platform's customer code that TAB_AurynClientes links to an ERP customer (CodClientes),
// as the Auryn integration joins it; the map leaves it to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_AurynClientes
	{
		public int CodAurynCliente { get; set; }
	}
}
