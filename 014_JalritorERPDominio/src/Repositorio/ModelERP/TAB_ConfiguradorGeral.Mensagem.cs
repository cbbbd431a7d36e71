// Members of TAB_ConfiguradorGeral that the VExpenses integration reads (the general access token
// and whether the expenses' image links are kept); the map leaves them to EF's conventions (a
// column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ConfiguradorGeral
	{
		public string TokenAcessoVExpenses { get; set; }
		public bool SalvarArquivosOriundosIntegracaoVExpenses { get; set; }
	}
}
