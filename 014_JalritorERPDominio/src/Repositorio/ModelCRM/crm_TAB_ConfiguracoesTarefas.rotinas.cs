// Member of crm_TAB_ConfiguracoesTarefas that the Azure DevOps task webhook reads (and that its
// carrier ConfiguracoesAzureDevopsTarefas holds): the Azure DevOps activity name mapped to the task
// type; the map leaves the column to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_ConfiguracoesTarefas
	{
		public string Activity { get; set; }
	}
}
