/*
 * Inserts or updates a requisition product line from its view model. A positive Cod loads the
 * existing line and validates it as a change, while zero creates one owned by a requisition or by
 * the session user. The entity is marked modified or added, then saved only when persisteEntidade
 * is true.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras.Produtos.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras.Produtos
{
	public class GravarProdutos
    {
        DataBaseEntities _db;
        public GravarProdutos(DataBaseEntities db = null)
        {
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;
        }
		public TAB_RequisicoesComprasProdutos Gravar(MV_Produtos mvProdutos, bool persisteEntidade)
		{
			try
			{
				TAB_RequisicoesComprasProdutos tabRequisicoesComprasProdutos;
				TipoDeValidacao tipoValidacao = TipoDeValidacao.Novo;

				// On update, only Observacao and Quantidade are copied from the view model; the
				// product and owner keep the values they were given when the line was created.
				if (mvProdutos.Cod > 0)
				{
					tabRequisicoesComprasProdutos = _db.TAB_RequisicoesComprasProdutos.Find(mvProdutos.Cod);
					if (tabRequisicoesComprasProdutos == null)
						throw new RegraDeNegocioException("Produto de requisição de compra não encontrado!");

					tipoValidacao = TipoDeValidacao.Alterar;
				}
				else
				{
					tabRequisicoesComprasProdutos = new TAB_RequisicoesComprasProdutos();
					tabRequisicoesComprasProdutos.CodProdutos = mvProdutos.CodProdutos;
					// Exactly one owner is set. A positive requisition code links the line to it;
					// otherwise the session user owns the line, which leaves it pending as read by
					// RetornaProdutosPendentesUsuario.
					if (mvProdutos.CodRequisicoesCompras.Int() > 0)
					{
						tabRequisicoesComprasProdutos.CodRequisicoesCompras = mvProdutos.CodRequisicoesCompras;
						tabRequisicoesComprasProdutos.CodUsuarios = null;
					}
					else
					{
						tabRequisicoesComprasProdutos.CodUsuarios = _db.SessionUser.Cod;
						tabRequisicoesComprasProdutos.CodRequisicoesCompras = null;
					}
				}

				tabRequisicoesComprasProdutos.Observacao = mvProdutos.Observacao;
				tabRequisicoesComprasProdutos.Quantidade = mvProdutos.Quantidade;

				// Validation runs before the entity is attached or added, so a rejected new line
				// never enters the context.
				tabRequisicoesComprasProdutos.Validar(tipoValidacao, _db);

				// Setting the state to Modified marks every property of the loaded line for
				// update, not only the two copied above.
				if (tipoValidacao == TipoDeValidacao.Alterar)
					_db.Entry(tabRequisicoesComprasProdutos).State = EntityState.Modified;
				else
					_db.TAB_RequisicoesComprasProdutos.Add(tabRequisicoesComprasProdutos);

				if (persisteEntidade)
					_db.SaveChanges();

				return tabRequisicoesComprasProdutos;
			}
			catch (RegraDeNegocioException ex)
			{
				// Business rule errors are rethrown with the same message, and other exceptions
				// are not caught.
				throw new RegraDeNegocioException(ex.Message, ex);
			}
		}
    }
}
