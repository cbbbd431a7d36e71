/*
 * Links a price rule to a product brand. The model's rule reference, or its rule key, and its
 * CodMarcas are copied into a new row. The row is then validated as an inclusion and added to the
 * context. It is persisted immediately only when persisteEntidade is true.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras {
    public class GravarProdutosPrecosRegrasMarcas {

        private DataBaseEntities _db;

        /// <summary>
        /// Without an injected context, this class works in isolation on its own instance.
        /// </summary>
        public GravarProdutosPrecosRegrasMarcas(DataBaseEntities db = null) {
            if (db == null) {
                _db = new DataBaseEntities();
            } else {
                _db = db;
            }
        }

        public TAB_ProdutosPrecosRegrasProdutosMarcas Gravar(MV_ProdutosPrecosRegrasMarcas produtosMarcas, bool persisteEntidade ) {
            try {
                TAB_ProdutosPrecosRegrasProdutosMarcas produtosPrecosMarcas = new TAB_ProdutosPrecosRegrasProdutosMarcas();

                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Incluir;

                // Either the rule object or its key identifies the parent. The object path also
                // covers a rule that has not yet been saved.
                if (produtosMarcas.TAB_ProdutosPrecosRegras != null) {
                    produtosPrecosMarcas.TAB_ProdutosPrecosRegras = produtosMarcas.TAB_ProdutosPrecosRegras;
                } else {
                    produtosPrecosMarcas.CodProdutosPrecoRegras = produtosMarcas.CodProdutosPrecoRegras;
                }

                // CodMarcas from the model lands in CodProdutosMarcas on the row.
                produtosPrecosMarcas.CodProdutosMarcas = produtosMarcas.CodMarcas;
                produtosPrecosMarcas.Validar(tipoDeValidacao, _db);
                _db.TAB_ProdutosPrecosRegrasProdutosMarcas.Add(produtosPrecosMarcas);

                // The returned row is the one the context tracks, whether or not it has been saved
                // yet.
                if (persisteEntidade) _db.SaveChanges();

                return produtosPrecosMarcas;
            } catch (RegraDeNegocioException rne) {
                throw new RegraDeNegocioException(rne.Message, rne);
            }
        }
    }
}
