// Member of TAB_Empresas that the VExpenses integration reads (the company's own access token),
// written from that user; the map leaves it to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Empresas
	{
		public string TokenAcessoVExpenses { get; set; }
	}
}
