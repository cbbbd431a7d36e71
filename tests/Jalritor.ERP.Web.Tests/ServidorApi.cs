// The web host on the ERP's database: the SQL Server stand-in started on a free port, the database
// ERP created with the API tokens the tests send, and the host pointed at it.
using System;
using System.Data.SqlClient;
using Jalritor.ERP.Dominio.ApiControllers;
using SqlServer.Tests;

namespace Jalritor.ERP.Web.Tests
{
    public sealed class ServidorApi : IDisposable
    {
        public const string TokenPortalCliente = "5b1e0c2a-portal-cliente";
        public const string TokenMobile = "9f4d7a31-mobile";

        readonly SqlServerStub sql;
        public WebHost Host { get; }

        public ServidorApi()
        {
            sql = new SqlServerStub();
            try
            {
                CriarBanco();
                Host = new WebHost("127.0.0.1," + sql.Port);
            }
            catch
            {
                sql.Dispose();
                throw;
            }
        }

        void CriarBanco()
        {
            using (var c = new SqlConnection(sql.ConnectionString() + ";Pooling=false"))
            {
                c.Open();
                new SqlCommand("CREATE DATABASE ERP", c).ExecuteNonQuery();
            }
            using (var c = new SqlConnection(sql.ConnectionString("ERP") + ";Pooling=false"))
            {
                c.Open();
                // The columns of TAB_TokenAPI that the check of the API's callers reads
                new SqlCommand("CREATE TABLE TAB_TokenAPI (Cod int IDENTITY(1,1) PRIMARY KEY, CodUsuarios int NULL, TipoAPI int NOT NULL, Token nvarchar(100) NULL)", c).ExecuteNonQuery();
                Token(c, TipoAPI.PortalCliente, TokenPortalCliente);
                Token(c, TipoAPI.Mobile, TokenMobile);
            }
        }

        static void Token(SqlConnection c, TipoAPI tipo, string token)
        {
            var comando = new SqlCommand("INSERT INTO TAB_TokenAPI (TipoAPI, Token) VALUES (@tipo, @token)", c);
            comando.Parameters.AddWithValue("@tipo", (int)tipo);
            comando.Parameters.AddWithValue("@token", token);
            comando.ExecuteNonQuery();
        }

        public void Dispose()
        {
            Host.Dispose();
            sql.Dispose();
        }
    }
}
