// Member of crm_TAB_AtividadesLog that the Azure DevOps work item integration reads (the user of a
// log entry, null where none); the map leaves it to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_AtividadesLog
	{
		public int? CodUsuarios { get; set; }
	}
}
