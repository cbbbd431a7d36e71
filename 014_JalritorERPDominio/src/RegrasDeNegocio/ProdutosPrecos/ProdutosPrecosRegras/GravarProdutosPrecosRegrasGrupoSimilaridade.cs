/*
 * Links a price rule to a similarity group. The link row copies the rule reference, or its key
 * when no rule object is supplied, along with the group value. It is validated as an inclusion and
 * added to the context. Saving happens here only if the caller requests it.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras {
    public class GravarProdutosPrecosRegrasGrupoSimilaridade {

        /// <summary>
        /// The same instance can be reused for several links, since each Gravar call builds a fresh
        /// row.
        /// </summary>
        private DataBaseEntities _db;

        public GravarProdutosPrecosRegrasGrupoSimilaridade(DataBaseEntities db = null) {
            if (db == null) {
                _db = new DataBaseEntities();
            } else {
                _db = db;
            }
        }

        public TAB_ProdutosPrecosRegrasGrupoSimilaridade Gravar(MV_ProdutosPrecosRegrasGrupoSimilaridade produtosPrecosRegrasGrupoSimilaridade, bool persisteEntidade ) {
            try {
                TAB_ProdutosPrecosRegrasGrupoSimilaridade produtosPrecosGrupoSimilaridade = new TAB_ProdutosPrecosRegrasGrupoSimilaridade();

                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Incluir;

                // A rule object in the model takes priority over its key. This lets a rule that is
                // still unsaved receive its links in one commit.
                if (produtosPrecosRegrasGrupoSimilaridade.TAB_ProdutosPrecosRegras != null) {
                    produtosPrecosGrupoSimilaridade.TAB_ProdutosPrecosRegras = produtosPrecosRegrasGrupoSimilaridade.TAB_ProdutosPrecosRegras;
                } else {
                    produtosPrecosGrupoSimilaridade.CodProdutosPrecoRegras = produtosPrecosRegrasGrupoSimilaridade.CodProdutosPrecoRegras;
                }

                // Unlike the other link rows, the group value is copied as is, rather than through
                // a Cod key field.
                produtosPrecosGrupoSimilaridade.GrupoSimilaridade = produtosPrecosRegrasGrupoSimilaridade.GrupoSimilaridade;
                produtosPrecosGrupoSimilaridade.Validar(tipoDeValidacao, _db);
                _db.TAB_ProdutosPrecosRegrasGrupoSimilaridade.Add(produtosPrecosGrupoSimilaridade);

                // Without a save here, the row remains only in the context, and the returned
                // object is the same instance that context tracks.
                if (persisteEntidade) _db.SaveChanges();

                return produtosPrecosGrupoSimilaridade;
            } catch (RegraDeNegocioException rne) {
                throw new RegraDeNegocioException(rne.Message, rne);
            }
        }
    }
}
