// The web host on the ERP's database: the SQL Server stand-in started on a free port, the host
// pointed at it with the automatic routines on, whose start makes the database ERP through the
// database updater (001), and the rows the tests read (BancoERP).
using System;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Web.Tests
{
    [CollectionDefinition(ServidorApi.Colecao)]
    public class ColecaoServidorApi : ICollectionFixture<ServidorApi> { }

    public sealed class ServidorApi : IDisposable
    {
        public const string Colecao = "web host on the ERP database";

        readonly SqlServerStub sql;
        public WebHost Host { get; }

        public ServidorApi()
        {
            sql = new SqlServerStub();
            try
            {
                // The connection file beside Global.asax, with the automatic routines on (the dashboard at /hangfire)
                var conexao = new Jalritor.Util.Conn.Connection { Server = "127.0.0.1," + sql.Port, User = "sa", Password = "x" };
                conexao.DataBase.Add(new Jalritor.Util.Conn.DataBase { DataBaseName = "ERP", UtilizarRotinasAutomaticas = true });
                Host = new WebHost("127.0.0.1," + sql.Port, conexao);
                BancoERP.Criar(sql.ConnectionString("ERP") + ";Pooling=false");
            }
            catch
            {
                sql.Dispose();
                throw;
            }
        }

        public void Dispose()
        {
            Host.Dispose();
            sql.Dispose();
        }
    }
}
