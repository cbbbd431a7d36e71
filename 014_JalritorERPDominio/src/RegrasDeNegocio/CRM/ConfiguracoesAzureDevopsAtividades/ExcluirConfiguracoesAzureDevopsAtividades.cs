/*
 * Deletes one activity configuration by key: a missing row raises a business-rule exception, and
 * the row is validated for deletion before removal, so a failed check leaves it in the database.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesAzureDevopsAtividades
{
	public class ExcluirConfiguracoesAzureDevopsAtividades
	{
		private DataBaseEntities _db;

		public ExcluirConfiguracoesAzureDevopsAtividades(DataBaseEntities db = null)
		{
		 _db = db ?? new DataBaseEntities();
		}

		public void Excluir(int cod)
		{
			var configAtividade = _db.crm_TAB_ConfiguracoesAtividades.Find(cod);
			if (configAtividade == null)
				throw new RegraDeNegocioException("Configuração não foi encontrada para realizar a exclusão.");

			configAtividade.Validar(TipoDeValidacao.Excluir, _db);
			_db.crm_TAB_ConfiguracoesAtividades.Remove(configAtividade);
			_db.SaveChanges();
		}
	}
}
