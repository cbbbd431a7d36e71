/*
 * Links a price rule to a company. The link row is built from the input model, with the parent
 * rule set by object or by key. It is checked for inclusion and added to the context, and it is
 * saved immediately only when persisteEntidade is true.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras {
    public class GravarProdutosPrecosRegrasEmpresas {

        private DataBaseEntities _db;

        /// <summary>
        /// A null argument gives the instance a private context. A shared context is needed when
        /// this row must be saved together with its parent rule.
        /// </summary>
        public GravarProdutosPrecosRegrasEmpresas(DataBaseEntities db = null) {
            if (db == null) {
                _db = new DataBaseEntities();
            } else {
                _db = db;
            }
        }

        public TAB_ProdutosPrecosRegrasEmpresas Gravar(MV_ProdutosPrecosRegrasEmpresas produtosEmpresas, bool persisteEntidade ) {
            try {
                TAB_ProdutosPrecosRegrasEmpresas produtosPrecosEmpresas = new TAB_ProdutosPrecosRegrasEmpresas();

                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Incluir;

                if (produtosEmpresas.TAB_ProdutosPrecosRegras != null) {
                    produtosPrecosEmpresas.TAB_ProdutosPrecosRegras = produtosEmpresas.TAB_ProdutosPrecosRegras;
                } else {
                    produtosPrecosEmpresas.CodProdutosPrecoRegras = produtosEmpresas.CodProdutosPrecoRegras;
                }

                produtosPrecosEmpresas.CodEmpresas = produtosEmpresas.CodEmpresas;
                // The check comes before Add, so an invalid link is never tracked by the context.
                produtosPrecosEmpresas.Validar(tipoDeValidacao, _db);
                _db.TAB_ProdutosPrecosRegrasEmpresas.Add(produtosPrecosEmpresas);

                // Passing false leaves the insert pending, which suits adding many company links
                // before one SaveChanges.
                if (persisteEntidade) _db.SaveChanges();

                return produtosPrecosEmpresas;
            } catch (RegraDeNegocioException rne) {
                throw new RegraDeNegocioException(rne.Message, rne);
            }
        }
    }
}
