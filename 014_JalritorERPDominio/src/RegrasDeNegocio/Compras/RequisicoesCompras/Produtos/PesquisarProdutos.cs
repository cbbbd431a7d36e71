/*
 * Reads requisition product lines, either one by key or the list still pending for a user.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras.Produtos
{
	public class PesquisarProdutos
    {
        DataBaseEntities _db;
        public PesquisarProdutos(DataBaseEntities db = null)
        {
            if (db != null)
                this._db = db;
            else
                this._db = new DataBaseEntities();
        }
		/// <summary>
		/// Throws instead of returning null when the key has no row, so callers never need to check
		/// for null.
		/// </summary>
		public TAB_RequisicoesComprasProdutos Pesquisar(int cod)
		{
			TAB_RequisicoesComprasProdutos tabRequisicoesComprasProdutos = _db.TAB_RequisicoesComprasProdutos.Find(cod);
			if (tabRequisicoesComprasProdutos == null)
				throw new RegraDeNegocioException("Produto da requisição de compra não encontrado!");

			return tabRequisicoesComprasProdutos;
		}
		/// <summary>
		/// A codUsuarios of 0 means the session user. Pending lines are those owned by the user
		/// with no requisition set, which is how GravarProdutos stores lines saved before a
		/// requisition exists.
		/// </summary>
		public List<TAB_RequisicoesComprasProdutos> RetornaProdutosPendentesUsuario(int codUsuarios = 0)
		{
			if (codUsuarios == 0)
				codUsuarios = _db.SessionUser.Cod;

			return _db.TAB_RequisicoesComprasProdutos.Where(rcp => rcp.CodUsuarios == codUsuarios && rcp.CodRequisicoesCompras == null).ToList();
		}
    }
}
