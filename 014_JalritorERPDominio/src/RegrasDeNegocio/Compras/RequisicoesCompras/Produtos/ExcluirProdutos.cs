/*
 * Deletes requisition product lines, either one by key or entity, or all lines of a requisition or
 * the user's pending lines. Every deletion checks for null and runs Excluir validation before
 * removing the row, and saving depends on persisteEntidade.
 */
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras.Produtos
{
	public class ExcluirProdutos
	{
		DataBaseEntities _db;
		public ExcluirProdutos(DataBaseEntities db = null)
		{
			if (db != null)
				this._db = db;
			else
				this._db = new DataBaseEntities();
		}
		/// <summary>
		/// A key with no row reaches the null check in the overload and throws. This overload saves
		/// immediately by default.
		/// </summary>
		public void Excluir(int codRequisicoesComprasProdutos, bool persisteEntidade = true)
		{
			var tabRequisicoesComprasProdutos = _db.TAB_RequisicoesComprasProdutos.Find(codRequisicoesComprasProdutos);
			Excluir(tabRequisicoesComprasProdutos, persisteEntidade);
		}
        public void Excluir(TAB_RequisicoesComprasProdutos tabRequisicoesComprasProdutos, bool persisteEntidade)
        {
            if (tabRequisicoesComprasProdutos == null)
                throw new RegraDeNegocioException("Produto da requisição de compra não encontrado para ser excluído.");

            tabRequisicoesComprasProdutos.Validar(TipoDeValidacao.Excluir, _db);

			_db.TAB_RequisicoesComprasProdutos.Remove(tabRequisicoesComprasProdutos);
            if (persisteEntidade)
				_db.SaveChanges();
        }
		/// <summary>
		/// A positive code selects that requisition's products. Zero or a negative code selects the
		/// session user's products that have no requisition.
		/// </summary>
		public void ExcluirTodos(int codRequisicoesCompras, bool persisteEntidade)
		{
			var produtos = _db.TAB_RequisicoesComprasProdutos.Select(rcp => rcp);
			var where = LinqKit.PredicateBuilder.True<TAB_RequisicoesComprasProdutos>();
			if (codRequisicoesCompras > 0)
				where = where.And(x => x.CodRequisicoesCompras == codRequisicoesCompras);
			else
				where = where.And(x => x.CodRequisicoesCompras == null && x.CodUsuarios == _db.SessionUser.Cod);

			var prods = produtos.AsExpandable().Where(where).ToList();
			// Removals pass false, so a single SaveChanges below writes them together. A
			// validation failure stops the loop and leaves earlier removals pending in the
			// context.
			prods.ForEach(produto => Excluir(produto, false));

			if (persisteEntidade)
				_db.SaveChanges();
		}
	}
}
