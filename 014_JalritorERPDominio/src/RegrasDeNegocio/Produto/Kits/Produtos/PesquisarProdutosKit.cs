/*
 * Looks up one kit price row by its key, on a given context or a newly created one. It raises a
 * business rule error when no row exists, so a returned value is never null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Exception = Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Kits.Produtos
{
    public class PesquisarProdutosKit
    {
        private DataBaseEntities _db;

        public PesquisarProdutosKit(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// cod is the key of a TAB_ProdutosKitPrecos row, not of a kit item.
        /// </summary>
        public TAB_ProdutosKitPrecos Pesquisar(int cod)
        {
            TAB_ProdutosKitPrecos produtosKitPreco = _db.TAB_ProdutosKitPrecos.Find(cod);

            if (produtosKitPreco == null) throw new Exception.RegraDeNegocioException("Produto do Kit não encontrado, realize a pesquisa novamente.");

            return produtosKitPreco;
        }
    }
}
