/*
 * Inserts or updates one activity configuration: a positive Cod loads and overwrites the stored
 * row, while zero or a negative Cod creates a new one. The incoming status code, State and text
 * field are copied onto the entity, which is validated against the same context before being added
 * or marked modified and saved.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesAzureDevopsAtividades.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesAzureDevopsAtividades
{
	public class GravarConfiguracoesAzureDevopsAtividades
	{
		private DataBaseEntities _db;

		public GravarConfiguracoesAzureDevopsAtividades (DataBaseEntities db = null)
		{
			if (db == null)
				_db = new DataBaseEntities();
			else
				_db = db;
		}

		public crm_TAB_ConfiguracoesAtividades Gravar(Entidades.ConfiguracoesAzureDevopsAtividades configAtividade)
		{
			try
			{
				crm_TAB_ConfiguracoesAtividades _configAtividade = new crm_TAB_ConfiguracoesAtividades();

				// The same Cod > 0 test picks both the validation mode and the save path below:
				// Cod 7 gives Editar and a Modified entry, while Cod 0 gives Incluir and an Add.
				var tipoValidacao = configAtividade.Cod > 0 ? TipoDeValidacao.Editar : TipoDeValidacao.Incluir;

				if (configAtividade.Cod > 0)
				{
					// Alteração
					_configAtividade = _db.crm_TAB_ConfiguracoesAtividades.Find(configAtividade.Cod);
					if (_configAtividade == null)
						throw new RegraDeNegocioException("Configuração não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");
				}

				_configAtividade.CodAtividadesStatus = configAtividade.CodAtividadesStatus;
				_configAtividade.State = configAtividade.State;
				_configAtividade.CampoTextoInteracao = configAtividade.CampoTextoInteracao;

				_configAtividade.Validar(tipoValidacao, _db);

				if (configAtividade.Cod > 0)
					_db.Entry(_configAtividade).State = System.Data.Entity.EntityState.Modified;
				else
					_db.crm_TAB_ConfiguracoesAtividades.Add(_configAtividade);

				_db.SaveChanges();

				return _configAtividade;
			}
			catch (RegraDeNegocioException explRegraNeg)
			{
				// Only business-rule exceptions are rewrapped, keeping the message; any other
				// exception passes through unchanged.
				throw new RegraDeNegocioException(explRegraNeg.Message, explRegraNeg);
			}
		}
	}
}
