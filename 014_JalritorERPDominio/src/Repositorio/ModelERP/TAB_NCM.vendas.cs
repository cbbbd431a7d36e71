/*
 * Declares the NCM code itself, with its Descricao, Tipo and Fonte as text.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_NCM
	{
		public string NCM { get; set; }
		public string Descricao { get; set; }
		public string Tipo { get; set; }
		public string Fonte { get; set; }
	}
}
