/*
 * Checks that DataBaseEntities saves rows of several mapped entities, including one in the paf
 * schema, into a SQL Server database named ERP and reads them back. The constructor creates the
 * database and three tables with hand-written DDL when they are absent, so each test instance can
 * run it again; the goal test creates its own three tables. Each test writes in one context and
 * reads in a fresh one, so values come back through the mapping from the database, not from the
 * first context's tracked objects.
 */
using System;
using System.Data.Entity;
using System.Data.SqlClient;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAuditoria;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.Repositorio.ModelPAF;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The context opened on the SQL Server stand-in (stubs/SqlServer): rows of different areas
    /// saved through their maps and read back by a second context.
    /// </summary>
    public class BancoTests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public BancoTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                // Runs on a connection with no database name, since ERP may not exist yet.
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = new DataBaseEntities(_servidor.ConnectionString("ERP")))
            {
                // PercentualInicial, PercentualFinal and ValorTaxaRecebimentoSC are money, which
                // keeps four decimal places; the 0.1234 round trip below relies on that.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_Umidade') IS NULL CREATE TABLE TAB_Umidade (Cod int IDENTITY(1,1) PRIMARY KEY, CodEmpresas int NOT NULL, PercentualInicial money NOT NULL, PercentualFinal money NOT NULL, CodCulturasTiposUmidade int NULL, ValorTaxaRecebimentoSC money NULL)");
                // Non-nullable value columns such as ValorDesconto receive the entity's default 0
                // when a test leaves them unset.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('paf.TAB_DavLogs') IS NULL CREATE TABLE paf.TAB_DavLogs (Cod int IDENTITY(1,1) PRIMARY KEY, DataHora datetime NOT NULL, CodDAV int NOT NULL, TipoDAV int NOT NULL, CodProdutos int NOT NULL, Descricao varchar(120) NULL, Quantidade decimal(19,4) NOT NULL, ValorUnitario decimal(19,4) NOT NULL, ValorDesconto decimal(19,4) NOT NULL, ValorAcrescimo decimal(19,4) NOT NULL, ValorTotal decimal(19,4) NOT NULL, TipoAlteracao varchar(20) NULL)");
                // Acao is varchar, so the audit test expects the action as text.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_Auditoria') IS NULL CREATE TABLE TAB_Auditoria (Cod int IDENTITY(1,1) PRIMARY KEY, Acao varchar(15) NULL, Texto varchar(2000) NULL, Objeto varchar(100) NULL, Chave varchar(30) NULL, Pagina varchar(100) NULL, CodUsuarios int NOT NULL, CodigoUsuarioPortal int NULL, Data datetime NOT NULL, IP varchar(20) NULL)");
            }
        }

        /// <summary>
        /// Each call opens a new context on ERP; tests use one to write and another to read.
        /// </summary>
        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        [Fact]
        public void FaixaDeUmidadeGravadaVoltaComAsCasasDoMapa()
        {
            int cod;
            using (var db = Abrir())
            {
                // Cod is left at 0; the identity fills it and SaveChanges copies it back, which
                // the NotEqual check below depends on.
                var faixa = new TAB_Umidade { CodEmpresas = 1, PercentualInicial = 13.5m, PercentualFinal = 14.25m, ValorTaxaRecebimentoSC = 0.1234m };
                db.Set<TAB_Umidade>().Add(faixa);
                db.SaveChanges();
                cod = faixa.Cod;
            }

            Assert.NotEqual(0, cod);
            using (var db = Abrir())
            {
                var lida = db.Set<TAB_Umidade>().Single(u => u.Cod == cod);
                Assert.Equal(14.25m, lida.PercentualFinal);
                Assert.Equal(0.1234m, lida.ValorTaxaRecebimentoSC);
                // Never set, so the nullable column reads back as null.
                Assert.Null(lida.CodCulturasTiposUmidade);
            }
        }

        [Fact]
        public void LogDeDavNoEsquemaPafVoltaComSeuTipo()
        {
            using (var db = Abrir())
            {
                // ValorDesconto and ValorAcrescimo are not set and are saved as 0 into their NOT
                // NULL columns; TipoDAV is an enum stored in an int column.
                db.Set<paf_TAB_DavLogs>().Add(new paf_TAB_DavLogs { DataHora = new DateTime(2024, 5, 2, 10, 30, 0), CodDAV = 77, TipoDAV = TipoDAV.Orcamento, CodProdutos = 5, Descricao = "Semente", Quantidade = 2.5m, ValorUnitario = 10m, ValorTotal = 25m, TipoAlteracao = "Inclusao" });
                db.SaveChanges();
            }

            using (var db = Abrir())
            {
                var log = db.Set<paf_TAB_DavLogs>().Single(l => l.CodDAV == 77);
                // Reading the int back as TipoDAV.Orcamento checks the enum mapping in both
                // directions.
                Assert.Equal(TipoDAV.Orcamento, log.TipoDAV);
                Assert.Equal(2.5m, log.Quantidade);
                Assert.Equal(new DateTime(2024, 5, 2, 10, 30, 0), log.DataHora);
            }
        }

        [Fact]
        public void MetaGravadaComSeuAgrupamentoVoltaPelasRelacoesDoMapa()
        {
            int cod;
            using (var db = Abrir())
            {
                // These tables are created here rather than in the constructor; the IF OBJECT_ID
                // guards keep repeated runs from failing.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_IndicadoresNewRepositorioMetas') IS NULL CREATE TABLE TAB_IndicadoresNewRepositorioMetas (Cod int IDENTITY(1,1) PRIMARY KEY, FonteDados int NULL, TipoAgrupamento int NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_IndicadoresNewRepositorioMetasAgrupamentos') IS NULL CREATE TABLE TAB_IndicadoresNewRepositorioMetasAgrupamentos (Cod int IDENTITY(1,1) PRIMARY KEY, CodIndicadoresNewRepositorioMetas int NOT NULL, TipoAgrupamento int NOT NULL, FonteDados int NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_IndicadoresNewRepositorioMetasValores') IS NULL CREATE TABLE TAB_IndicadoresNewRepositorioMetasValores (Cod int IDENTITY(1,1) PRIMARY KEY, ValorMeta decimal(15,4) NULL, CodIndicadoresNewRepositorioMetasAgrupamentos int NULL, CodIndicadoresNewRepositorioMetas int NOT NULL, CodAgrupamentosValores int NULL, CodAgrupamento varchar(50) NULL, DescricaoAgrupamento varchar(200) NULL, DataInicial datetime NULL, DataFinal datetime NULL)");

                // The grouping and the value share this one repository object, so it is inserted
                // once and both rows get the same CodIndicadoresNewRepositorioMetas.
                var repositorio = new TAB_IndicadoresNewRepositorioMetas();
                var porCliente = new TAB_IndicadoresNewRepositorioMetasAgrupamentos { TAB_IndicadoresNewRepositorioMetas = repositorio, TipoAgrupamento = 9 };
                var meta = new TAB_IndicadoresNewRepositorioMetasValores
                {
                    TAB_IndicadoresNewRepositorioMetas = repositorio,
                    TAB_IndicadoresNewRepositorioMetasAgrupamentos = porCliente,
                    CodAgrupamento = "15",
                    DescricaoAgrupamento = "Cooperativa Central",
                    ValorMeta = 1250.3333m,
                    DataInicial = new DateTime(2024, 1, 1),
                    DataFinal = new DateTime(2024, 1, 31)
                };
                // Only the value is added, yet SaveChanges also inserts the repository and the
                // grouping reached through its navigation properties, parents first, and fills the
                // foreign keys from their generated Cod values.
                db.Set<TAB_IndicadoresNewRepositorioMetasValores>().Add(meta);
                db.SaveChanges();
                cod = meta.Cod;
            }

            using (var db = Abrir())
            {
                // Include loads the grouping in the same query, so it is present on this fresh
                // context.
                var meta = db.Set<TAB_IndicadoresNewRepositorioMetasValores>().Include(v => v.TAB_IndicadoresNewRepositorioMetasAgrupamentos).Single(v => v.Cod == cod);
                Assert.Equal(1250.3333m, meta.ValorMeta);
                Assert.Equal(9, meta.TAB_IndicadoresNewRepositorioMetasAgrupamentos.TipoAgrupamento);
                // Both rows must point to the single repository set through the navigation
                // properties when saving.
                Assert.Equal(meta.CodIndicadoresNewRepositorioMetas, meta.TAB_IndicadoresNewRepositorioMetasAgrupamentos.CodIndicadoresNewRepositorioMetas);
                Assert.Equal(new DateTime(2024, 1, 31), meta.DataFinal);
            }
        }

        [Fact]
        public void AuditoriaGravadaComOContextoChegaAoBanco()
        {
            using (var db = Abrir())
            {
                // Gravar is given this context; Acao.Sistema, object Arquivo and key 341 are the
                // values checked below.
                new RegrasDeNegocio.Auditoria(db).Gravar(RegrasDeNegocio.Auditoria.Acao.Sistema, "Importou arquivo de retorno", "Arquivo", "341", "", true);
            }

            using (var db = Abrir())
            {
                var registro = db.Set<TAB_Auditoria>().Single(a => a.Chave == "341");
                // Expects the action to be stored under its name, Sistema, in the varchar Acao
                // column.
                Assert.Equal("Sistema", registro.Acao);
                Assert.Equal("Arquivo", registro.Objeto);
            }
        }
    }
}
