/*
 * Carries the values of a report-sending routine form into
 * GravarRotinasAutomaticasEnvioRelatorios. A Cod above zero selects an edit, otherwise a create,
 * and the items of the ListaFiltrosParametros ListView become the routine's filter parameter
 * values.
 */
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioRelatorios.Entidades
{
	public class MV_EnvioRelatorios
	{
		public int Cod { get; set; }
		public string Descricao { get; set; }
		public string ExpressaoCrontab { get; set; }
		public string Destinatarios { get; set; }
		public string TituloEmail { get; set; }
		public string TextoEmail { get; set; }
		public int CodGeradorArquivos { get; set; }
		public bool NaoEnviarAvisoFalha { get; set; }
		public bool EnviarEmailFalha { get; set; }
		public bool EnviarMensagemFalha { get; set; }
		public int? CodUsuariosMensagemFalha { get; set; }
		public string EmailFalha { get; set; }
		public ListView ListaFiltrosParametros { get; set; }
	}
}
