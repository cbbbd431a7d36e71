/*
 * Saves a cancellation status for an e-commerce. A positive Cod updates the existing row, and
 * otherwise a new one is inserted. The e-commerce code, status id and description are copied onto
 * the entity, which is then flagged Modified or added. SaveChanges runs only when persisteEntidade
 * is true, so a caller sharing the context can commit several changes at once.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.StatusCancelamento.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.StatusCancelamento
{
	public class GravarStatusCancelamento
	{
		private DataBaseEntities _db;

		public GravarStatusCancelamento(DataBaseEntities db = null)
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

		public TAB_EcommerceStatusCancelamento Gravar(MV_EcommerceStatusCancelamento mvEcommerceStatusCancelamento, bool persisteEntidade)
		{
			try
			{
				TAB_EcommerceStatusCancelamento tabEcommerceStatusCancelamento = new TAB_EcommerceStatusCancelamento();
				TipoDeValidacao tipoValidacao = TipoDeValidacao.Insert;

				// A positive Cod that matches no row throws instead of falling back to an insert.
				if (mvEcommerceStatusCancelamento.Cod > 0)
				{
					tabEcommerceStatusCancelamento = _db.TAB_EcommerceStatusCancelamento.Find(mvEcommerceStatusCancelamento.Cod);
					if (tabEcommerceStatusCancelamento == null)
						throw new RegraDeNegocioException("Status de cancelamento não foi encontrado para realizar a atualização.");

					tipoValidacao = TipoDeValidacao.Update;
				}

				tabEcommerceStatusCancelamento.CodEcommerce = mvEcommerceStatusCancelamento.CodEcommerce;
				tabEcommerceStatusCancelamento.IdStatusEcommerceCancelamento = mvEcommerceStatusCancelamento.IdStatusEcommerceCancelamento;
				tabEcommerceStatusCancelamento.DescricaoStatusEcommerce = mvEcommerceStatusCancelamento.DescricaoStatusEcommerce;

				if (tipoValidacao == TipoDeValidacao.Update)
					_db.Entry(tabEcommerceStatusCancelamento).State = EntityState.Modified;
				else
					_db.TAB_EcommerceStatusCancelamento.Add(tabEcommerceStatusCancelamento);
				
				if (persisteEntidade)
				{
					_db.SaveChanges();
				}

				return tabEcommerceStatusCancelamento;
			}
			catch (RegraDeNegocioException ex)
			{
				// Business-rule errors are rewrapped with the same message, and other exceptions
				// propagate as thrown.
				throw new RegraDeNegocioException(ex.Message, ex);
			}
		}
	}
}
