/*
 * Turns mobile sync log view models into TAB_MobileSincronizacaoLog rows, inserting or updating
 * each one, then purges logs older than 30 days. The public batch method calls the private
 * single-record overload with persistence off. Both the record changes and the deletions queued by
 * ExcluirMobileSincronizacaoLog on the same context are then committed by one SaveChanges at the
 * end. Business rule exceptions are rethrown with the same message and the original as inner
 * exception; other exceptions pass through unchanged.
 */
using System.Collections.Generic;
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.MobileSincronizacaoLog.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.MobileSincronizacaoLog
{
    public class GravarMobileSincronizacaoLog
    {
        private DataBaseEntities _db;

        public GravarMobileSincronizacaoLog(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        /// <summary>
        /// An empty list still runs the cleanup and saves.
        /// </summary>
        public void Gravar(List<MV_MobileSincronizacaoLog> logs, bool persisteEntidade = true)
        {
            try
            {
                foreach (var log in logs)
                    Gravar(log, false);

                //Excluir Logs que estejam acima do limiar Max.
                new ExcluirMobileSincronizacaoLog(_db).ExcluirLogsAntigos(30, false);

                // With false, inserts, updates and deletions all stay pending for the caller to
                // save.
                if (persisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
        
        private TAB_MobileSincronizacaoLog Gravar(MV_MobileSincronizacaoLog mvMobileSincronizacaoLog, bool persisteEntidade = true)
        {
            try
            {
                TipoDeValidacao tipoValidacao;
                TAB_MobileSincronizacaoLog Log;
                // An existing Cod must exist in the table, otherwise a business exception is
                // raised; a new entity is created only when Cod is zero or less.
                if (mvMobileSincronizacaoLog.Cod > 0)
                {
                    Log = _db.TAB_MobileSincronizacaoLog.Find(mvMobileSincronizacaoLog.Cod);
                    if (Log == null) throw new RegraDeNegocioException("Log de Sincronização do Mobile não encontrado.");

                    tipoValidacao = TipoDeValidacao.Alterar;
                }
                else
                {
                    Log = new TAB_MobileSincronizacaoLog();
                    tipoValidacao = TipoDeValidacao.Salvar;
                }

                // All fields are overwritten, nulls included, so an update replaces every stored
                // value. Cod itself is never copied.
                Log.CodUsuarios = mvMobileSincronizacaoLog.CodUsuarios;
                Log.Entidade = mvMobileSincronizacaoLog.Entidade;
                Log.DataInicioApi = mvMobileSincronizacaoLog.DataInicioApi;
                Log.DataFimApi = mvMobileSincronizacaoLog.DataFimApi;
                Log.DataInicioGravar = mvMobileSincronizacaoLog.DataInicioGravar;
                Log.DataFimGravar = mvMobileSincronizacaoLog.DataFimGravar;
                Log.TempoTotal = mvMobileSincronizacaoLog.TempoTotal;
                Log.Operacao = mvMobileSincronizacaoLog.Operacao;
                Log.QuantidadeRegistros = mvMobileSincronizacaoLog.QuantidadeRegistros;
                Log.SincronizacaoID = mvMobileSincronizacaoLog.SincronizacaoID;
                
                // Validation runs after mapping, so it sees the final values, and before the
                // entity is added or marked modified.
                Log.Validar(tipoValidacao, _db);
                
                // Marking the entry Modified sends every property in the UPDATE, not just the
                // changed ones.
                if (tipoValidacao == TipoDeValidacao.Alterar)
                    _db.Entry(Log).State = EntityState.Modified;
                else
                    _db.TAB_MobileSincronizacaoLog.Add(Log);

                if (persisteEntidade)
                    _db.SaveChanges();

                return Log;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
