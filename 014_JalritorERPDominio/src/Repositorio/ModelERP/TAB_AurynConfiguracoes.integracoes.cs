// The order platform's login and password kept in the Auryn configuration, which the import
// controller hands to the integration; the map leaves them to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_AurynConfiguracoes
	{
		public string LoginAuryn { get; set; }
		public string SenhaAuryn { get; set; }
	}
}
