using System.Data.Entity;
using System.Data.Entity.Infrastructure;
using System.Data.Entity.SqlServer;
using Jalritor.ERP.Dominio.Repositorio;

// One test at a time: building the whole model in parallel contexts now and then brings the Mono test host down.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// Opens DataBaseEntities on SQL Server's provider without reaching a server: the provider
    /// version is given, so the model is built and entities are tracked without a connection.
    /// </summary>
    internal static class ContextoSemServidor
    {
        private class Configuracao : DbConfiguration
        {
            public Configuracao()
            {
                SetProviderServices(SqlProviderServices.ProviderInvariantName, SqlProviderServices.Instance);
                SetManifestTokenResolver(new Versao());
            }
        }

        private class Versao : IManifestTokenResolver
        {
            public string ResolveManifestToken(System.Data.Common.DbConnection connection) => "2008";
        }

        static ContextoSemServidor()
        {
            DbConfiguration.SetConfiguration(new Configuracao());
        }

        public static DataBaseEntities Abrir()
        {
            return new DataBaseEntities("Data Source=127.0.0.1,1;Initial Catalog=ERP;Integrated Security=False;User ID=erp;Password=erp");
        }
    }
}
