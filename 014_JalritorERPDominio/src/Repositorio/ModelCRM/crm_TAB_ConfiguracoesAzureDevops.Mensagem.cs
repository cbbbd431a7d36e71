// Members of crm_TAB_ConfiguracoesAzureDevops that the Azure DevOps integration reads; the map
// leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_ConfiguracoesAzureDevops
	{
		public string UrlAzureDevops { get; set; }
		public string Organizacao { get; set; }
		public string Projeto { get; set; }
	}
}
