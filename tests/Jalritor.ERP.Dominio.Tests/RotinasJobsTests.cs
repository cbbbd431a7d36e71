using System.Collections.Generic;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.Linq;
using System.Text.RegularExpressions;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Nota;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The automatic routines' database steps on the context over the SQL Server stand-in: the bank
    /// remittance routine's batch (the titles marked sent and the bank's file sequence) run as one
    /// transaction, and the Giver routine marking the notes Giver received.
    /// </summary>
    public class RotinasJobsTests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public RotinasJobsTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
                foreach (string tabela in new[] { "TAB_Bancos", "TAB_FinanceiroTitulos", "TAB_Notas" })
                {
                    var criar = Regex.Match(script, @"create table \[dbo\]\.\[" + tabela + @"\] \([\s\S]*?\);", RegexOptions.IgnoreCase);
                    db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL " + criar.Value.TrimEnd(';'));
                }
            }
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        [Fact]
        public void LoteDaRemessaFalhandoDesfazTudoEInteiroGrava()
        {
            int banco, titulo;
            using (var db = Abrir())
            {
                var b = db.TAB_Bancos.Add(new TAB_Bancos { Descricao = "Banco da remessa", SequenciaArquivoPagamento = 7 });
                var t = db.TAB_FinanceiroTitulos.Add(new TAB_FinanceiroTitulos { Tipo = "P", Numero = "500", Sequencia = 1, Valor = 10m });
                db.SaveChanges();
                banco = b.Cod;
                titulo = t.Cod;
            }

            using (var db = Abrir())
            {
                // As the routine builds it: the titles sent, then the bank's sequence; here a statement fails last
                string falha = db.VariasEtapasSQLNew(new List<string>
                {
                    string.Format(" UPDATE TAB_FinanceiroTitulos SET EnviadoBanco = 1, CodBancos = {0} WHERE Cod = {1}; ", banco, titulo),
                    string.Format(" UPDATE TAB_Bancos SET SequenciaArquivoPagamento = 8 WHERE Cod = {0}; ", banco),
                    " UPDATE TAB_TabelaQueNaoExiste SET Coluna = 1 "
                });
                Assert.StartsWith("Erro:", falha);
            }

            using (var db = Abrir())
            {
                Assert.Equal(7, db.TAB_Bancos.Single(b => b.Cod == banco).SequenciaArquivoPagamento);
                Assert.Null(db.TAB_FinanceiroTitulos.Single(t => t.Cod == titulo).CodBancos);

                string ok = db.VariasEtapasSQLNew(new List<string>
                {
                    string.Format(" UPDATE TAB_FinanceiroTitulos SET EnviadoBanco = 1, CodBancos = {0} WHERE Cod = {1}; ", banco, titulo),
                    "  ",
                    string.Format(" UPDATE TAB_Bancos SET SequenciaArquivoPagamento = 8 WHERE Cod = {0}; ", banco)
                });
                Assert.Equal("", ok);
            }

            using (var db = Abrir())
            {
                Assert.Equal(8, db.TAB_Bancos.Single(b => b.Cod == banco).SequenciaArquivoPagamento);
                Assert.Equal(banco, db.TAB_FinanceiroTitulos.Single(t => t.Cod == titulo).CodBancos);
            }
        }

        [Fact]
        public void NotasRecebidasPeloGiverMarcadasEAsOutrasNao()
        {
            int recebida, outra;
            using (var db = Abrir())
            {
                var a = db.TAB_Notas.Add(new TAB_Notas { NumeroNota = 1, Situacao = "N", CodClientes = 1, CodEmpresas = 1, CodNaturezaOperacao = 1, DataEmissao = new System.DateTime(2026, 3, 1) });
                var b = db.TAB_Notas.Add(new TAB_Notas { NumeroNota = 2, Situacao = "N", CodClientes = 1, CodEmpresas = 1, CodNaturezaOperacao = 1, DataEmissao = new System.DateTime(2026, 3, 1) });
                db.SaveChanges();
                recebida = a.Cod;
                outra = b.Cod;
            }

            using (var db = Abrir())
                new GravarNota(db).AtualizaNotasIntegracaoGiver(new List<int> { recebida, 999999 }, true);

            using (var db = Abrir())
            {
                Assert.True(db.TAB_Notas.Single(n => n.Cod == recebida).IntegradaGiver);
                Assert.NotEqual(true, db.TAB_Notas.Single(n => n.Cod == outra).IntegradaGiver);
            }
        }
    }
}
