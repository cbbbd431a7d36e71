using System;
using System.Data;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.AppPortal;

namespace Jalritor.ERP.Dominio.Aplicacao
{
    /// <summary>
    /// The ERP's licence, checked on the App Portal (027 VerificaLicenca) for the client and serial
    /// of the connection file's first database, with the version and size of the SQL Server the
    /// context is on. A refusal, or a portal that cannot be reached, raises the portal's message.
    /// </summary>
    public static class LicencaHelper
    {
        public static string Verificar(DataBaseEntities db)
        {
            var dataBase = new Conn(false, false).connection.DataBase.FirstOrDefault();
            int codigoCliente = dataBase?.CodigoCliente ?? 0;
            string serial = dataBase?.Serial ?? string.Empty;

            var conexao = db.Database.Connection;
            bool abrir = conexao.State != ConnectionState.Open;
            if (abrir)
                conexao.Open();
            string versao;
            try
            {
                versao = conexao.ServerVersion;
            }
            finally
            {
                if (abrir)
                    conexao.Close();
            }
            // size is counted in 8 KB pages; the portal takes megabytes
            int tamanho = db.Database.SqlQuery<int>("SELECT CAST(ISNULL(SUM(CAST(size AS bigint)), 0) * 8 / 1024 AS int) FROM sys.database_files").FirstOrDefault();

            // No earlier successful check is kept, so the portal's grace period for an unreachable
            // portal does not apply.
            return new VerificaLicenca().Verificar(DateTime.MinValue, codigoCliente, Aplicativo._ERP, serial, versao, tamanho);
        }
    }
}
