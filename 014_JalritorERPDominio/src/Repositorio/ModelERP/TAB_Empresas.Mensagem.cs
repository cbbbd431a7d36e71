// Members of TAB_Empresas that the VExpenses integration (the company's own access token) and the store
// integrations (the company's abbreviation, also read by the inventory's SQL) read, written
// from those users; the map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Empresas
	{
		public string TokenAcessoVExpenses { get; set; }
		public string AbreviaturaEmpresa { get; set; }
	}
}
