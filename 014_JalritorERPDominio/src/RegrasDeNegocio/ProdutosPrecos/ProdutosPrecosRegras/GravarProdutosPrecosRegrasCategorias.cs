/*
 * Links a price rule to a product category. A new row is built from the input model, validated as
 * an inclusion against the context and queued for insert. It is saved at once only on request, and
 * the tracked row is returned either way.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras {
    public class GravarProdutosPrecosRegrasCategorias {

        /// <summary>
        /// Every validation, add and save goes through this context, so callers that share it can
        /// batch several writes.
        /// </summary>
        private DataBaseEntities _db;

        public GravarProdutosPrecosRegrasCategorias(DataBaseEntities db = null) {
            if (db == null) {
                _db = new DataBaseEntities();
            } else {
                _db = db;
            }
        }

        public TAB_ProdutosPrecosRegrasCategorias Gravar(MV_ProdutosPrecosRegrasCategorias produtosPrecosRegrasCategorias, bool persisteEntidade ) {
            try {
                TAB_ProdutosPrecosRegrasCategorias produtosPrecosCategorias = new TAB_ProdutosPrecosRegrasCategorias();

                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Incluir;

                // If the model holds the rule object, the row is tied through the navigation
                // property. The framework can then set the key when a new rule is saved in the
                // same SaveChanges. Otherwise only the rule key is copied.
                if (produtosPrecosRegrasCategorias.TAB_ProdutosPrecosRegras != null) {
                    produtosPrecosCategorias.TAB_ProdutosPrecosRegras = produtosPrecosRegrasCategorias.TAB_ProdutosPrecosRegras;
                } else {
                    produtosPrecosCategorias.CodProdutosPrecoRegras = produtosPrecosRegrasCategorias.CodProdutosPrecoRegras;
                }

                produtosPrecosCategorias.CodCategorias = produtosPrecosRegrasCategorias.CodCategoria;
                produtosPrecosCategorias.Validar(tipoDeValidacao, _db);
                _db.TAB_ProdutosPrecosRegrasCategorias.Add(produtosPrecosCategorias);

                if (persisteEntidade) _db.SaveChanges();

                return produtosPrecosCategorias;
            } catch (RegraDeNegocioException rne) {
                throw new RegraDeNegocioException(rne.Message, rne);
            }
        }
    }
}
