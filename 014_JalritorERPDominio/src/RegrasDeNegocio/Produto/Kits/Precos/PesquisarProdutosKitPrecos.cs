/*
 * Looks up one kit price row by key through the context and turns a missing row into a
 * business-rule exception that asks the user to search again.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Kits.Precos
{
    public class PesquisarProdutosKitPrecos
    {
        private readonly DataBaseEntities _db;

        public PesquisarProdutosKitPrecos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Never returns null: an unknown key makes Find return null, which becomes the exception.
        /// </summary>
        public TAB_ProdutosKitPrecos Pesquisar(int cod)
        {
            var entidade = _db.TAB_ProdutosKitPrecos.Find(cod);

            if (entidade == null)
                throw new RegraDeNegocioException(
                    "Preço de produto do Kit não encontrado, realize a pesquisa novamente.");

            return entidade;
        }
    }
}
