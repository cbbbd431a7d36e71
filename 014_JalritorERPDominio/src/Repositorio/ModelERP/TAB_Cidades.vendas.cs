/*
 * Adds the city's country IBGE code and country name, both optional, to TAB_Cidades.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Cidades
	{
		public int? CodPaisIBGE { get; set; }
		public string NomePaisIBGE { get; set; }
	}
}
