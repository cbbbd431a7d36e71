/*
 * Prepares SQL Server for Hangfire storage by checking for and creating a HangFire login, a user
 * and an owned schema. The context is either injected or created new.
 */
using System;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire
{
    public class UsuarioHangfire
    {
        private Repositorio.DataBaseEntities db;

        /// <summary>
        /// A null or omitted argument makes the class build its own DataBaseEntities(true).
        /// </summary>
        public UsuarioHangfire(Repositorio.DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new Repositorio.DataBaseEntities(true);
        }

        public bool VerificaUsuarioExiste()
        {
            // Converting the count to bit gives false for 0 and true for any positive count. The
            // check looks only at the database user, not the server login.
            return db.Database.SqlQuery<bool>("SELECT Convert(bit, count(*)) FROM sys.sysusers WHERE name = 'HangFire'").FirstOrDefault();
        }

        public void CriarUsuario()
        {
            // The IF NOT EXISTS guards let the batch be rerun without failing on the existing
            // login, user or schema. The ownership change and the CREATE TABLE grant run again on
            // every call.
            string sql = "  IF NOT EXISTS (SELECT 1 FROM sys.syslogins WHERE [name] = 'HangFire') EXEC ('CREATE LOGIN [HangFire] WITH PASSWORD = ''<HANGFIRE_PASSWORD>'' ') " + Environment.NewLine;
            sql += " IF NOT EXISTS (SELECT 1 FROM sys.sysusers WHERE [name] = 'HangFire') EXEC ('CREATE USER [HangFire] FOR LOGIN [HangFire]') " + Environment.NewLine;
            sql += " IF NOT EXISTS (SELECT 1 FROM sys.schemas WHERE [name] = 'HangFire') EXEC ('CREATE SCHEMA [HangFire]') " + Environment.NewLine;
            sql += " ALTER AUTHORIZATION ON SCHEMA::[HangFire] TO [HangFire] " + Environment.NewLine;
            sql += " GRANT CREATE TABLE TO [HangFire] " + Environment.NewLine;

            db.Database.ExecuteSqlCommand(sql);
        }
    }
}
