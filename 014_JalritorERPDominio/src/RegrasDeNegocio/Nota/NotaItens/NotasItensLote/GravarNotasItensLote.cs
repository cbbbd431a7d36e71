/*
 * Inserts a new lot for a note item or updates the quantity of an existing one, saving immediately
 * in both cases. An insert reserves the lot table through TabelasEmUso before taking the next Cod
 * from GetNext. The reservation is held through SaveChanges and released in finally, so it is
 * freed even when saving fails. Updates take no reservation.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Lote.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotaItens.NotasItensLote
{
    public class GravarNotasItensLote
    {
        private DataBaseEntities _db;

        public GravarNotasItensLote(DataBaseEntities db = null)
        {
            if (db == null) _db = new DataBaseEntities();
            else _db = db;
        }

        public void Gravar(int codNotasItens, MV_ItensLote lote, bool importacao = false)
        {
            try
            {
                TAB_NotasItensLote NotasItensLote;
                // Cod zero means insert; any other value, negatives included, is looked up for
                // update.
                if (lote.Cod == 0)
                {
                    TabelasEmUso.Reservar(ref _db, new List<string> { "TAB_NotasItensLote" });
                    // An insert always fills Quantidade and never QuantidadeImportar, whatever
                    // importacao says.
                    NotasItensLote = new TAB_NotasItensLote
                    {
                        Cod = new RepositorioEF<TAB_NotasItensLote>(){ Context = _db }.GetNext(x => x.Cod),
                        CodNotasItens = codNotasItens,
                        Lote = lote.Lote,
                        Fabricacao = lote.Fabricacao,
                        Validade = lote.Validade,
                        Quantidade = lote.Quantidade
                    };
                    _db.TAB_NotasItensLote.Attach(NotasItensLote);
                    NotasItensLote.Validar(TipoDeValidacao.Salvar, _db);
                    _db.TAB_NotasItensLote.Add(NotasItensLote);
                }
                else
                {
                    NotasItensLote = _db.TAB_NotasItensLote.Find(lote.Cod);
                    if (NotasItensLote == null) throw new RegraDeNegocioException("Lote não foi encontrado, não foi possível realizar a atualização");
                    // Only the flagged property is marked modified, so SaveChanges writes just
                    // that column and leaves the other quantity untouched.
                    if (importacao)
                    {
                        NotasItensLote.QuantidadeImportar = lote.Quantidade;
                        _db.Entry(NotasItensLote).Property(x => x.QuantidadeImportar).IsModified = true;
                    }
                    else
                    {
                        NotasItensLote.Quantidade = lote.Quantidade;
                        _db.Entry(NotasItensLote).Property(x => x.Quantidade).IsModified = true;
                    }
                }
                // There is no persistence flag here, so this commits everything pending on a
                // shared context, not only this lot.
                _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
            finally
            {
                // The check repeats the insert condition, so the release happens only when
                // Reservar was called.
                if (lote.Cod == 0) TabelasEmUso.Liberar(ref _db);
            }
        }
    }
}
