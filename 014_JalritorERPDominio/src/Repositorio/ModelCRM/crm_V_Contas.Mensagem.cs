// Member of the view crm_V_Contas that the Azure DevOps work item integration reads; the map leaves
// it to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_V_Contas
	{
		public string Descricao { get; set; }
	}
}
