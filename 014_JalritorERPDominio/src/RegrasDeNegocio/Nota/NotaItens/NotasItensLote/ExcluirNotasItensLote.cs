/*
 * Removes or resets the lot rows linked to invoice items through the shared context. Excluir
 * either clears one lot's pending import quantities or deletes the lot together with its lot
 * details and vehicle details. LimparRegistrosImportar clears the import quantities of every lot
 * on one invoice and always saves.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Lote.LotesDetalhes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.VeiculoDetalhes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.VeiculoDetalhes.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotaItens.NotasItensLote
{
    public class ExcluirNotasItensLote
    {
        #region Propriedades privadas
        private DataBaseEntities _db;
        #region Construtor
        public ExcluirNotasItensLote(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
        #endregion
        #endregion
        /// <summary>
        /// cod must match an existing lot row, since the result of Find is used without a null
        /// check. The dependent deletions run with saving off, so when persisteEntidade is true the
        /// details and the lot row are written in one SaveChanges.
        /// </summary>
        public void Excluir(int cod, bool persisteEntidade, bool importacao = false)
        {
            try
            {
                var existe = _db.TAB_NotasItensLote.Find(cod);

                if (importacao)
                {
                    existe.QuantidadeImportar = null;
                    existe.QuantidadeImportarSaldo = null;
                    // Only the two cleared columns are flagged modified, so the update targets
                    // them rather than the whole row.
                    _db.Entry(existe).Property(x => x.QuantidadeImportar).IsModified = true;
                    _db.Entry(existe).Property(x => x.QuantidadeImportarSaldo).IsModified = true;
                }
                else
                {
                    // GetValueOrDefault passes product code 0 when the item has no product.
                    new ExcluirProdutosLotesDetalhes(_db).Excluir(_db.UsuarioAtivo.Cod, existe.TAB_NotasItens.CodProdutos.GetValueOrDefault(), existe.Lote, false);
                    new ExcluirProdutoVeiculoDetalhes(_db).Excluir(_db.UsuarioAtivo.Cod, existe.Lote, false);
					_db.TAB_NotasItensLote.Remove(existe);
                }

                if (persisteEntidade)
                    _db.SaveChanges();
           
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        public void LimparRegistrosImportar(int codNotas)
        {
            try
            {
                // Collects every lot whose invoice item belongs to codNotas. When none are found,
                // SaveChanges still runs with nothing from this method pending.
                var notasItensLote = _db.TAB_NotasItensLote.Where(x => x.TAB_NotasItens.CodNotas == codNotas).ToList();

                notasItensLote.ForEach(x => {
                    x.QuantidadeImportar = null;
                    x.QuantidadeImportarSaldo = null;
                    _db.Entry(x).Property(y => y.QuantidadeImportar).IsModified = true;
                    _db.Entry(x).Property(y => y.QuantidadeImportarSaldo).IsModified = true;
                });

                _db.SaveChanges();

            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
