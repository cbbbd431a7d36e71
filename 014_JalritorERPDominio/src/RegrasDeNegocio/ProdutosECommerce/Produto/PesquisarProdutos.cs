// A product's link to a store by its code.
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Produto
{
    public class PesquisarProdutos
    {
        private DataBaseEntities _db;

        /// <summary>
        /// Without a context argument a new DataBaseEntities is created; passing the caller's
        /// context keeps the returned row tracked there for its later SaveChanges.
        /// </summary>
        public PesquisarProdutos(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public TAB_ProdutosECommerce Pesquisar(int cod)
        {
            // Find checks rows the context already tracks before querying, so a link added but not
            // yet saved in a shared context is also found.
            TAB_ProdutosECommerce produto = _db.TAB_ProdutosECommerce.Find(cod);
            // An unknown code throws RegraDeNegocioException, so this method never returns null.
            if (produto == null)
                throw new RegraDeNegocioException("Produto do e-commerce não encontrado!");

            return produto;
        }
    }
}
