using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Threading;

namespace Jalritor.ERP.Dominio.Repositorio
{
    /// <summary>
    /// Reserves tables for a routine that hands out its own keys (the next Cod read from the table,
    /// see RepositorioEF.GetNext): the context works inside one transaction that holds an exclusive
    /// lock on each table until Liberar, so two routines cannot draw the same code.
    /// </summary>
    public static class TabelasEmUso
    {
        /// <summary>
        /// Opens the context's transaction (when none is open) and locks the tables. A table held by
        /// another routine is tried again after tempoEspera milliseconds, up to
        /// tentativasNecessarias times; then the lock error reaches the caller.
        /// </summary>
        public static void Reservar(ref DataBaseEntities db, List<string> tabelas, int tempoEspera = 0, int tentativasNecessarias = 1)
        {
            if (db.Database.CurrentTransaction == null)
                db.Database.BeginTransaction(IsolationLevel.ReadCommitted);

            foreach (string tabela in tabelas)
            {
                for (int tentativa = 1; ; tentativa++)
                {
                    try
                    {
                        db.Database.ExecuteSqlCommand("SELECT TOP 0 NULL FROM [" + tabela.Replace("]", "]]") + "] WITH (TABLOCKX, HOLDLOCK)");
                        break;
                    }
                    catch (SqlException) when (tentativa < tentativasNecessarias)
                    {
                        Thread.Sleep(tempoEspera);
                    }
                }
            }
        }

        /// <summary>
        /// Commits the context's transaction, which ends the reservation (after waiting tempoEspera
        /// milliseconds when given).
        /// </summary>
        public static void Liberar(ref DataBaseEntities db, int tempoEspera = 0)
        {
            if (tempoEspera > 0)
                Thread.Sleep(tempoEspera);

            var transacao = db.Database.CurrentTransaction;
            if (transacao != null)
            {
                transacao.Commit();
                transacao.Dispose();
            }
        }
    }
}
