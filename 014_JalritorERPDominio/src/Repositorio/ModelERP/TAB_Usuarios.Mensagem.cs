// Member of TAB_Usuarios that the Azure DevOps integration reads (the user's personal access
// token), written from that user; the map leaves it to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Usuarios
	{
		public string TokenPATAzureDevops { get; set; }
	}
}
