/*
 * Links a price rule to a price type. A new row takes the parent rule, either as an object or as a
 * key, and the price type key from the model. It is then validated for inclusion and queued in the
 * context. It is written right away only if the caller asks, and the tracked row is returned.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras {
    public class GravarProdutosPrecosRegrasPrecosTipos {

        /// <summary>
        /// This context is shared with the caller when one is injected, so validation sees the same
        /// pending data as the caller.
        /// </summary>
        private DataBaseEntities _db;

        public GravarProdutosPrecosRegrasPrecosTipos(DataBaseEntities db = null) {
            if (db == null) {
                _db = new DataBaseEntities();
            } else {
                _db = db;
            }
        }

        public TAB_ProdutosPrecosRegrasProdutosPrecosTipos Gravar(MV_ProdutosPrecosRegrasPrecosTipos produtosPrecosTipos, bool persisteEntidade ) {
            try {
                TAB_ProdutosPrecosRegrasProdutosPrecosTipos produtosPrecosTiposPadrao = new TAB_ProdutosPrecosRegrasProdutosPrecosTipos();

                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Incluir;

                // A rule object in the model is preferred, so a rule being created in the same
                // batch can receive this link before it has a key.
                if (produtosPrecosTipos.TAB_ProdutosPrecosRegras != null) {
                    produtosPrecosTiposPadrao.TAB_ProdutosPrecosRegras = produtosPrecosTipos.TAB_ProdutosPrecosRegras;
                } else {
                    produtosPrecosTiposPadrao.CodProdutosPrecoRegras = produtosPrecosTipos.CodProdutosPrecoRegras;
                }

                // CodPrecosTipos in the model maps to CodProdutosPrecosTipos on the row.
                produtosPrecosTiposPadrao.CodProdutosPrecosTipos = produtosPrecosTipos.CodPrecosTipos;
                produtosPrecosTiposPadrao.Validar(tipoDeValidacao, _db);
                _db.TAB_ProdutosPrecosRegrasProdutosPrecosTipos.Add(produtosPrecosTiposPadrao);

                // Skipping the save here leaves the insert pending for a later SaveChanges on this
                // context.
                if (persisteEntidade) _db.SaveChanges();

                return produtosPrecosTiposPadrao;
            } catch (RegraDeNegocioException rne) {
                throw new RegraDeNegocioException(rne.Message, rne);
            }
        }

    }
    
}
