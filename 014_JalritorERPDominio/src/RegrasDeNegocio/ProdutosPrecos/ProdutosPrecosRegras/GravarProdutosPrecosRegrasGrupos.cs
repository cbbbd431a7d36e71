/*
 * Links a price rule to a product group. The input model supplies the parent rule and the group
 * key, which is stored in CodProdutosGrupos. The row is validated for inclusion, added to the
 * context and committed at once only when asked.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras {
    public class GravarProdutosPrecosRegrasGrupos {

        /// <summary>
        /// Every check and insert uses this context, whether it was injected or created in the
        /// constructor.
        /// </summary>
        private DataBaseEntities _db;

        public GravarProdutosPrecosRegrasGrupos(DataBaseEntities db = null) {
            if (db == null) {
                _db = new DataBaseEntities();
            } else {
                _db = db;
            }
        }

        public TAB_ProdutosPrecosRegrasProdutosGrupos Gravar(MV_ProdutosPrecosRegrasGrupos produtosGrupos, bool persisteEntidade ) {
            try {
                TAB_ProdutosPrecosRegrasProdutosGrupos produtosPrecosGrupos = new TAB_ProdutosPrecosRegrasProdutosGrupos();

                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Incluir;

                // Setting the navigation lets the framework resolve the rule key on save. The key
                // copy in the else branch applies only when no rule object came in.
                if (produtosGrupos.TAB_ProdutosPrecosRegras != null) {
                    produtosPrecosGrupos.TAB_ProdutosPrecosRegras = produtosGrupos.TAB_ProdutosPrecosRegras;
                } else {
                    produtosPrecosGrupos.CodProdutosPrecoRegras = produtosGrupos.CodProdutosPrecoRegras;
                }

                produtosPrecosGrupos.CodProdutosGrupos = produtosGrupos.CodGrupos;
                // A failed check throws before Add, leaving the context without this row.
                produtosPrecosGrupos.Validar(tipoDeValidacao, _db);
                _db.TAB_ProdutosPrecosRegrasProdutosGrupos.Add(produtosPrecosGrupos);

                // With false, the caller owns the commit of this and any other pending rows.
                if (persisteEntidade) _db.SaveChanges();

                return produtosPrecosGrupos;
            } catch (RegraDeNegocioException rne) {
                throw new RegraDeNegocioException(rne.Message, rne);
            }
        }
    }
}
