/*
 * Links a price rule to a single product. The new row gets the parent rule, either as an object or
 * as a key, and the product key. It is validated as an inclusion, then added to the context, with
 * a commit only when requested. The parameter named produtosPrecosTipos carries the product link
 * model.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras {
    public class GravarProdutosPrecosRegrasProdutos {

        /// <summary>
        /// Each add and save goes to this context, whether it was injected or created here.
        /// </summary>
        private DataBaseEntities _db;

        public GravarProdutosPrecosRegrasProdutos(DataBaseEntities db = null) {
            if (db == null) {
                _db = new DataBaseEntities();
            } else {
                _db = db;
            }
        }

        public TAB_ProdutosPrecosRegrasProdutos Gravar(MV_ProdutosPrecosRegrasProdutos produtosPrecosTipos, bool persisteEntidade ) {
            try {
                TAB_ProdutosPrecosRegrasProdutos produtosPrecos = new TAB_ProdutosPrecosRegrasProdutos();

                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Incluir;

                // Linking through the rule object lets the framework fill the foreign key on save,
                // which suits a new rule saved together with its products.
                if (produtosPrecosTipos.TAB_ProdutosPrecosRegras != null) {
                    produtosPrecos.TAB_ProdutosPrecosRegras = produtosPrecosTipos.TAB_ProdutosPrecosRegras;
                } else {
                    produtosPrecos.CodProdutosPrecoRegras = produtosPrecosTipos.CodProdutosPrecoRegras;
                }

                produtosPrecos.CodProdutos = produtosPrecosTipos.CodProdutos;
                // A validation failure throws before Add, so nothing is queued.
                produtosPrecos.Validar(tipoDeValidacao, _db);
                _db.TAB_ProdutosPrecosRegrasProdutos.Add(produtosPrecos);

                // False defers the insert to the caller's later SaveChanges.
                if (persisteEntidade) _db.SaveChanges();

                return produtosPrecos;
            } catch (RegraDeNegocioException rne) {
                throw new RegraDeNegocioException(rne.Message, rne);
            }
        }
    }
}
