// Members of TAB_Usuarios that the Azure DevOps integration (the user's personal access token) and the internal messages (the user's e-mail)
// read; the map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Usuarios
	{
		public string TokenPATAzureDevops { get; set; }
		public string Email { get; set; }
	}
}
