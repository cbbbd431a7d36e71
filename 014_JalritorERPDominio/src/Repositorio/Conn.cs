using Jalritor.Util.Conn;
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio
{
    /// <summary>
    /// The ERP's connection file (Jalritor.Util.Conn.Connection, conn.xml in the application's
    /// folder) read for the rules and jobs: the databases it lists and the connection strings of the
    /// first one, to the ERP database (StrSQL) and to its audit database (StrSQLAutitoria).
    /// </summary>
    public class Conn
    {
        private const string StrSQLFormat = "Persist Security Info=False;User ID={0};Password={1};Initial Catalog={2};Data Source={3};Connection TimeOut=200";

        public Connection connection { get; private set; }

        public string StrSQL { get; private set; }

        public string StrSQLAutitoria { get; private set; }

        /// <param name="conexaoERP">builds StrSQL.</param>
        /// <param name="conexaoAuditoria">builds StrSQLAutitoria.</param>
        public Conn(bool conexaoERP, bool conexaoAuditoria)
        {
            connection = new Connection();
            connection.Read();

            var dataBase = connection.DataBase.FirstOrDefault();
            if (dataBase == null)
                return;

            if (conexaoERP)
                StrSQL = string.Format(StrSQLFormat, connection.User, connection.Password, dataBase.DataBaseName, connection.Server);

            if (conexaoAuditoria)
            {
                // The updater writes the audit name back to the file; until then it is the ERP
                // database's name followed by "Auditoria".
                var nomeAuditoria = string.IsNullOrEmpty(dataBase.DataBaseAuditName) ? dataBase.DataBaseName + "Auditoria" : dataBase.DataBaseAuditName;
                StrSQLAutitoria = string.Format(StrSQLFormat, connection.User, connection.Password, nomeAuditoria, connection.Server);
            }
        }
    }
}
