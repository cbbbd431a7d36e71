/*
 * Saves a status mapping between the ERP and an e-commerce. A positive Cod updates the stored row,
 * and otherwise a new one is inserted. The model's fields are copied onto the entity and validated
 * for the chosen operation. The entity is then flagged Modified or added to the set, and
 * SaveChanges is left to the caller when persisteEntidade is false.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.StatusAtualizacao.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.StatusAtualizacao
{
	public class GravarStatusAtualizacao
	{
		private DataBaseEntities _db;

		public GravarStatusAtualizacao(DataBaseEntities db = null)
		{
			if (db != null)
			{
				_db = db;
			}
			else
			{
				_db = new DataBaseEntities();
			}
		}

		public TAB_EcommerceStatusAtualizacao Gravar(MV_EcommerceStatusAtualizacao mvEcommerceStatusAtualizacao, bool persisteEntidade)
		{
			try
			{
				// This new instance is kept only for inserts. A positive Cod replaces it with the
				// loaded row.
				var tabEcommerceStatusAtualizacao = new TAB_EcommerceStatusAtualizacao();
				var tipoValidacao = TipoDeValidacao.Insert;
				if (mvEcommerceStatusAtualizacao.Cod > 0)
				{
					tabEcommerceStatusAtualizacao = _db.TAB_EcommerceStatusAtualizacao.Find(mvEcommerceStatusAtualizacao.Cod);
					if (tabEcommerceStatusAtualizacao == null)
						throw new RegraDeNegocioException("Status de Integração não foi encontrada para realizar a atualização.");

					tipoValidacao = TipoDeValidacao.Update;
				}

				// CodEcommerce is copied on update as well, so an update can point the mapping at
				// another e-commerce. Only the ERP status code is copied, not the StatusERP text.
				tabEcommerceStatusAtualizacao.CodEcommerce = mvEcommerceStatusAtualizacao.CodEcommerce;
				tabEcommerceStatusAtualizacao.CodStatusERP = mvEcommerceStatusAtualizacao.CodStatusERP;
				tabEcommerceStatusAtualizacao.CodStatusEcommerce = mvEcommerceStatusAtualizacao.CodStatusEcommerce;
				tabEcommerceStatusAtualizacao.StatusEcommerce = mvEcommerceStatusAtualizacao.StatusEcommerce;
				tabEcommerceStatusAtualizacao.TipoAtualizacaoDocumento = mvEcommerceStatusAtualizacao.TipoAtualizacaoDocumento;
				tabEcommerceStatusAtualizacao.Validar(tipoValidacao, _db);

				if (tipoValidacao == TipoDeValidacao.Update)
					_db.Entry(tabEcommerceStatusAtualizacao).State = EntityState.Modified;
				else
					_db.TAB_EcommerceStatusAtualizacao.Add(tabEcommerceStatusAtualizacao);
				
				if (persisteEntidade)
				{
					_db.SaveChanges();
				}

				return tabEcommerceStatusAtualizacao;
			}
			catch (RegraDeNegocioException ex)
			{
				// The rewrap keeps the message and nests the original exception. Other exceptions
				// propagate unchanged.
				throw new RegraDeNegocioException(ex.Message, ex);
			}
		}
	}
}
