/*
 * View model for one task configuration, pairing a task type code and description with an Activity
 * value.
 */
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesAzureDevopsTarefas.Entidades
{
	public class ConfiguracoesAzureDevopsTarefas
	{
		public int Cod { get; set; }
		public int CodTarefasTipos { get; set; }
		public string TarefasTipos { get; set; }
		public string Activity { get; set; }
	}
}
