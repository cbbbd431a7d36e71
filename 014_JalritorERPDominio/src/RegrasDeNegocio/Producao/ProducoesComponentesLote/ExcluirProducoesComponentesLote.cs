/*
 * Deletes one production component lot row, along with the lot detail and vehicle detail records
 * for its lot number, all through one shared context. The helper deletions and this Remove are
 * saved together only when persisteEntidade is true, so a caller can batch several deletions.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Lote.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Lote.LotesDetalhes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.VeiculoDetalhes;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Producao.ProducoesComponentesLote
{
    public class ExcluirProducoesComponentesLote
    {
        #region Construtor

        private DataBaseEntities _db;

        /// <summary>
        /// A passed-in context lets these removals join the caller's pending changes; otherwise a
        /// new context is created.
        /// </summary>
        public ExcluirProducoesComponentesLote(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        #endregion Construtor

        #region Excluir

        public void Excluir(int cod, bool persisteEntidade)
        {
            try
            {
                TAB_ProducoesComponentesLote producoesComponentesLote = _db.TAB_ProducoesComponentesLote.Find(cod);

                ExcluirProdutosLotesDetalhes excluirProdutosLoteDetalhes = new ExcluirProdutosLotesDetalhes(_db);
                // The product code comes from the parent component, and GetValueOrDefault turns a
                // null CodProdutos into 0. The current user code comes from the context, and false
                // is passed through to the helper.
                excluirProdutosLoteDetalhes.Excluir(_db.UsuarioAtivo.Cod, producoesComponentesLote.TAB_ProducoesComponentes.CodProdutos.GetValueOrDefault(), producoesComponentesLote.Lote, false);

                ExcluirProdutoVeiculoDetalhes excluirProdutoVeiculoDetalhes = new ExcluirProdutoVeiculoDetalhes(_db);
                // Vehicle details are removed by lot number alone, with no product filter.
                excluirProdutoVeiculoDetalhes.Excluir(_db.UsuarioAtivo.Cod, producoesComponentesLote.Lote, false);

                _db.TAB_ProducoesComponentesLote.Remove(producoesComponentesLote);

                // With persisteEntidade false, the helper deletions and this removal stay pending
                // in the shared context until the caller saves it.
                if (persisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule exceptions are rewrapped with the same message and the original as
                // the inner exception. Other exception types pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
        #endregion Excluir
    }
}
