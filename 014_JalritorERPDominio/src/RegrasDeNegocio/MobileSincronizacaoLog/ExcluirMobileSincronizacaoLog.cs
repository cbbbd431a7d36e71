/*
 * Deletes sync log rows created before today minus a given number of days, running each row
 * through the Excluir validation first. Saving is optional, so the removals can be committed
 * together with other changes on a shared context.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.MobileSincronizacaoLog
{
    public class ExcluirMobileSincronizacaoLog
    {
        private DataBaseEntities _db;

        /// <summary>
        /// When a context is passed in, the removals stay pending on it and are committed by
        /// whoever calls SaveChanges on that context.
        /// </summary>
        public ExcluirMobileSincronizacaoLog(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public void ExcluirLogsAntigos(int diasPermanenciaLogs, bool persisteEntidade)
        {
            // A retention of zero or less turns the cleanup off entirely.
            if (diasPermanenciaLogs <= 0)
                return;

            //Excluir Logs que ultrapassem os dias máximos permitidos
            DateTime dataPermanenciaLogs = DateTime.Today.AddDays(-diasPermanenciaLogs);
            List<TAB_MobileSincronizacaoLog> listLogs = _db.TAB_MobileSincronizacaoLog
                .Where(q => q.DataCriacao < dataPermanenciaLogs)
                .ToList();
            // Every row is validated before RemoveRange queues any of them.
            foreach (var log in listLogs)
                log.Validar(TipoDeValidacao.Excluir, _db);
            _db.TAB_MobileSincronizacaoLog.RemoveRange(listLogs);

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
