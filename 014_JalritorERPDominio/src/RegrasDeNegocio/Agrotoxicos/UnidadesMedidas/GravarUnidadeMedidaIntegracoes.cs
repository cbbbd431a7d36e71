/*
 * Inserts or updates one integration record of a measurement unit. A Cod above zero loads the
 * existing row and validates it as an update; otherwise a new model is created and added. The
 * parent is set by object reference when one is supplied, as GravarUnidadeMedida does for a unit
 * not yet saved. Otherwise it is set by CodUnidadesMedidas.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;
using ModelUnidadesMedidasIntegracoes = Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_UnidadesMedidasIntegracoes;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.UnidadesMedidas
{
	public class GravarUnidadeMedidaIntegracoes
	{
		private DataBaseEntities _db;

		public GravarUnidadeMedidaIntegracoes(DataBaseEntities db = null)
		{
			if (db == null) _db = new DataBaseEntities();
			else _db = db;
		}

		public ModelUnidadesMedidasIntegracoes Gravar(Entidades.UnidadesMedidasIntegracoes unidadesMedidasIntegracoes, bool PersisteEntidade)
		{
			try
			{
				Util.TipoDeValidacao tipoValidacao = Util.TipoDeValidacao.Incluir;
				ModelUnidadesMedidasIntegracoes modelUnidadesMedidasIntegracoes = new ModelUnidadesMedidasIntegracoes();

				if (unidadesMedidasIntegracoes.Cod > 0)
				{
					modelUnidadesMedidasIntegracoes = _db.agrotoxico_TAB_UnidadesMedidasIntegracoes.Find(unidadesMedidasIntegracoes.Cod);
					if (modelUnidadesMedidasIntegracoes == null)
						throw new RegraDeNegocioException("Cadastro da Integração não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

					tipoValidacao = Util.TipoDeValidacao.Alterar;
				}

				// The reference takes precedence, so CodUnidadesMedidas is ignored whenever the
				// parent object is set.
				if (unidadesMedidasIntegracoes.agrotoxico_TAB_UnidadesMedidas != null)
					modelUnidadesMedidasIntegracoes.agrotoxico_TAB_UnidadesMedidas = unidadesMedidasIntegracoes.agrotoxico_TAB_UnidadesMedidas;
				else
					modelUnidadesMedidasIntegracoes.CodUnidadesMedidas = unidadesMedidasIntegracoes.CodUnidadesMedidas;
				modelUnidadesMedidasIntegracoes.TipoIntegracao = unidadesMedidasIntegracoes.TipoIntegracao;
				modelUnidadesMedidasIntegracoes.CodigoIntegracao = unidadesMedidasIntegracoes.CodigoIntegracao;
				modelUnidadesMedidasIntegracoes.Descricao = unidadesMedidasIntegracoes.Descricao;
				// Validation sees the final values and the context, and a failure throws before
				// the row is attached or added.
				modelUnidadesMedidasIntegracoes.Validar(tipoValidacao, _db);

				if (tipoValidacao == Util.TipoDeValidacao.Alterar)
					_db.Entry(modelUnidadesMedidasIntegracoes).State = EntityState.Modified;
				else
					_db.agrotoxico_TAB_UnidadesMedidasIntegracoes.Add(modelUnidadesMedidasIntegracoes);

				// Passing false leaves the change pending so a caller can commit it with other
				// changes.
				if (PersisteEntidade)
					_db.SaveChanges();

				return modelUnidadesMedidasIntegracoes;
			}
			catch (RegraDeNegocioException ex)
			{
				throw new RegraDeNegocioException(ex.Message, ex);
			}
		}

	}
}
