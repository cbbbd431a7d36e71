// The web host on the ERP's database: the SQL Server stand-in started on a free port, the database
// ERP created from the domain's model with the rows the tests read (BancoERP), and the host
// pointed at it.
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
                BancoERP.Criar(sql.ConnectionString() + ";Pooling=false", sql.ConnectionString("ERP") + ";Pooling=false");
                Host = new WebHost("127.0.0.1," + sql.Port);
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
