// Members of crm_TAB_Atividades that the Azure DevOps webhooks read and write (requesting user, current status of an
// activity; the responsible user is in the gerencial piece); the map leaves the columns to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_Atividades
	{
		public int? CodUsuariosSolicitante { get; set; }
		public int? Status { get; set; }
	}
}
