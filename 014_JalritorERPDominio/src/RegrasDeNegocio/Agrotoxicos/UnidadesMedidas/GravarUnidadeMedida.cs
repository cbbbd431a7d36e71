/*
 * Inserts or updates a measurement unit from the screen entity. A Cod above zero loads the
 * existing row and validates it as an update; otherwise a new model is validated and added. On
 * insert only, each attached integration is built through GravarUnidadeMedidaIntegracoes on the
 * same context. The integration is linked to the unit by object reference because the new unit has
 * no Cod until it is saved. Everything is saved in one call when PersisteEntidade is true.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;
using ModelUnidadesMedidas = Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_UnidadesMedidas;
using ModelUnidadesMedidasIntegracoes = Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_UnidadesMedidasIntegracoes;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.UnidadesMedidas
{
	public class GravarUnidadeMedida
	{
		private DataBaseEntities _db;

		public GravarUnidadeMedida(DataBaseEntities db = null)
		{
			if (db == null) _db = new DataBaseEntities();
			else _db = db;
		}

		public ModelUnidadesMedidas Gravar(Entidades.UnidadesMedidas unidadeMedida, bool PersisteEntidade)
		{
			try
			{
				Util.TipoDeValidacao tipoValidacao = Util.TipoDeValidacao.Incluir;
				ModelUnidadesMedidas modelUnidadesMedidas = new ModelUnidadesMedidas();

				if (unidadeMedida.Cod > 0)
				{
					modelUnidadesMedidas = _db.agrotoxico_TAB_UnidadesMedidas.Find(unidadeMedida.Cod);
					if (modelUnidadesMedidas == null)
						throw new RegraDeNegocioException("Cadastro da Unidade de Medida não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

					tipoValidacao = Util.TipoDeValidacao.Alterar;
				}
				modelUnidadesMedidas.TipoUnidade = unidadeMedida.TipoUnidade;
				modelUnidadesMedidas.Descricao = unidadeMedida.Descricao;
				modelUnidadesMedidas.Validar(tipoValidacao, _db);

				if (tipoValidacao == Util.TipoDeValidacao.Alterar)
					_db.Entry(modelUnidadesMedidas).State = EntityState.Modified;
				else
					_db.agrotoxico_TAB_UnidadesMedidas.Add(modelUnidadesMedidas);

				// Integrations sent with an update are ignored here; they are saved only when the
				// unit itself is new.
				if (tipoValidacao == Util.TipoDeValidacao.Incluir && unidadeMedida.UnidadesMedidasIntegracoes.Count > 0)
				{
					foreach (Entidades.UnidadesMedidasIntegracoes unidMedidaIntegracoes in unidadeMedida.UnidadesMedidasIntegracoes)
					{
						unidMedidaIntegracoes.agrotoxico_TAB_UnidadesMedidas = modelUnidadesMedidas;
						ModelUnidadesMedidasIntegracoes modelUnidadesMedidasIntegracoes = new GravarUnidadeMedidaIntegracoes(_db).Gravar(unidMedidaIntegracoes, false);
						_db.agrotoxico_TAB_UnidadesMedidasIntegracoes.Add(modelUnidadesMedidasIntegracoes);
					}
				}

				if (PersisteEntidade)
					_db.SaveChanges();

				return modelUnidadesMedidas;
			}
			catch (RegraDeNegocioException ex)
			{
				// Business errors are rethrown with the same message, keeping the original as the
				// inner exception.
				throw new RegraDeNegocioException(ex.Message, ex);
			}
		}

	}
}
