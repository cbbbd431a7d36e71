// Members of crm_TAB_AtividadesLog that an interaction on an activity (InteragirAtividades, from the
// Azure DevOps webhook) writes with its status entry: when, and the interaction's text; the map
// leaves the columns to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_AtividadesLog
	{
		public System.DateTime? Data { get; set; }
		public string Texto { get; set; }
	}
}
