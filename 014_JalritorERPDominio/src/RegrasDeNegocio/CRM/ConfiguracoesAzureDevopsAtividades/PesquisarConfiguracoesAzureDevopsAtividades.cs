/*
 * Loads one activity configuration entity by key through the held context, throwing a
 * business-rule exception instead of returning null when no row matches.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesAzureDevopsAtividades
{
	public class PesquisarConfiguracoesAzureDevopsAtividades
	{
		private DataBaseEntities _db;

		/// <summary>
		/// Passing in a context keeps the returned entity tracked by the caller's context.
		/// </summary>
		public PesquisarConfiguracoesAzureDevopsAtividades(DataBaseEntities db = null)
		{
			if (db != null)
				_db = db;
			else
				_db = new DataBaseEntities();
		}

		public crm_TAB_ConfiguracoesAtividades Pesquisar(int cod)
		{
			var configAtividade = _db.crm_TAB_ConfiguracoesAtividades.Find(cod);
			if (configAtividade == null)
				throw new RegraDeNegocioException("Configuração pesquisada não foi encontrada.");

			return configAtividade;
		}
	}
}
