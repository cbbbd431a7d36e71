/*
 * Flat view model for one activity configuration, carrying both the status code and its
 * description text.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesAzureDevopsAtividades.Entidades
{
	public class ConfiguracoesAzureDevopsAtividades
	{
		public int Cod { get; set; }
		public int CodAtividadesStatus { get; set; }
		public string Status { get; set; }
		public string State { get; set; }
		public string CampoTextoInteracao { get; set; }
	}
}
