/*
 * Checks four database steps of the automatic routines against a real SQL Server reached through
 * the SqlServerStub class fixture. xUnit shares the fixture across the class but builds a new
 * instance, and so runs the constructor, for each test. The constructor makes sure the ERP
 * database and five tables exist, cutting each table's definition out of the EF model's own
 * creation script so the columns follow the model. Each test seeds rows in one context, acts in a
 * second and asserts in a third, so every check reads what was committed and not what a context
 * still tracks.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.Linq;
using System.Text.RegularExpressions;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Retornos.Titulos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Nota;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Giver.NaturezasOperacoes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Giver.NaturezasOperacoes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Enumerados;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The automatic routines' database steps on the context over the SQL Server stand-in: the bank
    /// remittance routine's batch (the titles marked sent and the bank's file sequence) run as one
    /// transaction, the fees of the returns it imported matched to their receivables to be posted,
    /// and the Giver routine marking the notes Giver received.
    /// </summary>
    public class RotinasJobsTests : IClassFixture<SqlServerStub>
    {
        /// <summary>
        /// Gives the connection strings: with no argument for the server's default database, with
        /// "ERP" for the test database.
        /// </summary>
        private readonly SqlServerStub _servidor;

        /// <summary>
        /// Runs before every test, so each step here is guarded to be repeatable on a database that
        /// already holds earlier tests' tables and rows.
        /// </summary>
        public RotinasJobsTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                // Runs on the default connection because ERP may not exist yet; the IF NOT EXISTS
                // guard makes the repeat on every later test a no-op.
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                // CreateDatabaseScript yields the CREATE statements EF would issue for the whole
                // model; only the five listed tables are taken from it, leaving out every other
                // table and the keys between them.
                string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
                foreach (string tabela in new[] { "TAB_Bancos", "TAB_FinanceiroTitulos", "TAB_FinanceiroTitulosCobrancasRetornos", "TAB_Notas", "TAB_RotinasAutomaticasGiverNaturezasOperacoes" })
                {
                    // The lazy [\s\S]*? stops at the first ");" after the table's header, so the
                    // match is exactly that one CREATE TABLE statement; IgnoreCase lets the
                    // keywords match in either case.
                    var criar = Regex.Match(script, @"create table \[dbo\]\.\[" + tabela + @"\] \([\s\S]*?\);", RegexOptions.IgnoreCase);
                    // The trailing semicolon is trimmed so the statement becomes the body of the
                    // IF OBJECT_ID ... IS NULL guard; an existing table is kept together with its
                    // rows.
                    db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL " + criar.Value.TrimEnd(';'));
                }
            }
        }

        /// <summary>
        /// A new context for each phase, each disposed by its using block, so no phase can see
        /// another's tracked entities.
        /// </summary>
        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        /// <summary>
        /// The remittance batch must act as one transaction: a failing last statement undoes both
        /// updates before it, and a list holding a blank entry commits all of its statements.
        /// </summary>
        [Fact]
        public void LoteDaRemessaFalhandoDesfazTudoEInteiroGrava()
        {
            int banco, titulo;
            using (var db = Abrir())
            {
                // The sequence starts at 7 so that a rollback shows as 7 remaining and a commit as
                // 8.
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
                // Failure comes back as a returned string beginning with "Erro:", not as an
                // exception, so the test checks the text.
                Assert.StartsWith("Erro:", falha);
            }

            using (var db = Abrir())
            {
                // Both updates were undone: the sequence is still 7 and the title has no bank,
                // although those two statements ran before the failing one.
                Assert.Equal(7, db.TAB_Bancos.Single(b => b.Cod == banco).SequenciaArquivoPagamento);
                Assert.Null(db.TAB_FinanceiroTitulos.Single(t => t.Cod == titulo).CodBancos);

                // The whitespace-only entry sits between the two real statements; the whole list
                // must still succeed, which is reported as the empty string.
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
                // Committed in full: the bank's sequence is 8 and the title points at the bank.
                Assert.Equal(8, db.TAB_Bancos.Single(b => b.Cod == banco).SequenciaArquivoPagamento);
                Assert.Equal(banco, db.TAB_FinanceiroTitulos.Single(t => t.Cod == titulo).CodBancos);
            }
        }

        /// <summary>
        /// Three fee returns share the title's bank and NossoNumero: two of this run's import (2.5
        /// and 0) and one of another import (9). The load filtered by this import's IDsGuids must
        /// return two, both matched to the title, and only the nonzero fee may be posted.
        /// </summary>
        [Fact]
        public void TarifasDosRetornosDaRotinaAchamSeuTituloESoAsDeValorPodemSerLancadas()
        {
            var importacao = Guid.NewGuid();
            int banco, titulo;
            using (var db = Abrir())
            {
                var b = db.TAB_Bancos.Add(new TAB_Bancos { Descricao = "Itaú", NumeroBanco = 341 });
                db.SaveChanges();
                banco = b.Cod;
                // The title carries the same bank and NossoNumero as the fee rows, and client 12,
                // which the matched fee must report back.
                var t = db.TAB_FinanceiroTitulos.Add(new TAB_FinanceiroTitulos { Tipo = "R", Numero = "700", Sequencia = 1, Valor = 50m, CodBancos = banco, CodClientes = 12, NossoNumero = "000777" });
                db.SaveChanges();
                titulo = t.Cod;
                // A fee of this run's import, one of nothing, and one of another import
                db.TAB_FinanceiroTitulosCobrancasRetornos.Add(new TAB_FinanceiroTitulosCobrancasRetornos { CodBancos = banco, Tarifa = true, NossoNumero = "000777", ValorTarifa = 2.5m, IDGuid = importacao, DataImportacao = DateTime.Today });
                db.TAB_FinanceiroTitulosCobrancasRetornos.Add(new TAB_FinanceiroTitulosCobrancasRetornos { CodBancos = banco, Tarifa = true, NossoNumero = "000777", ValorTarifa = 0m, IDGuid = importacao, DataImportacao = DateTime.Today });
                db.TAB_FinanceiroTitulosCobrancasRetornos.Add(new TAB_FinanceiroTitulosCobrancasRetornos { CodBancos = banco, Tarifa = true, NossoNumero = "000777", ValorTarifa = 9m, IDGuid = Guid.NewGuid(), DataImportacao = DateTime.Today });
                db.SaveChanges();
            }

            using (var db = Abrir())
            {
                // RotinaAutomatica with the IDsGuids list limits the load to the listed imports,
                // which is what keeps the 9.00 fee of the other import out.
                var filtros = new MV_Filtros { RotinaAutomatica = true, TipoPainelRetornos = TipoPainelRetornos.Tarifas, IDsGuids = new List<string> { importacao.ToString() } };
                // Sorting by descending value fixes the order the asserts rely on: 2.5 first, then
                // 0.
                var tarifas = new ConsultarTitulos(filtros, db).CarregarDadosTarifas().OrderByDescending(x => x.ValorTarifa).ToList();

                Assert.Equal(new[] { 2.5m, 0m }, tarifas.Select(x => x.ValorTarifa));
                Assert.All(tarifas, x => Assert.Equal(titulo, x.CodFinanceiroTitulos));
                Assert.Equal(12, tarifas[0].CodClientes);
                // PermiteLancar follows the fee's value: 2.5 can be posted, the zero fee cannot.
                Assert.Equal(new[] { true, false }, tarifas.Select(x => x.PermiteLancar));
            }
        }

        /// <summary>
        /// Two notes are saved but only the first is passed, together with the absent code 999999;
        /// the absent code must not make the update fail, and the unlisted note must stay unmarked.
        /// </summary>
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
                // NotEqual(true) accepts both false and null, so the test does not depend on the
                // column's default.
                Assert.NotEqual(true, db.TAB_Notas.Single(n => n.Cod == outra).IntegradaGiver);
            }
        }

        /// <summary>
        /// Nature 77 is saved as pending once by user 21 and once by user 22, and both are
        /// accepted; user 22 saving it again is refused, so the check is per user and per nature.
        /// </summary>
        [Fact]
        public void NaturezaPendenteDoGiverDeCadaUsuarioSoRecusaARepetidaDoMesmo()
        {
            foreach (int usuario in new[] { 21, 22 })
                using (var db = Abrir())
                {
                    // Gravar takes the user from the context's SessionUser; the saved rows'
                    // CodUsuarios show it below.
                    db.SessionUser = new SessionUser { Cod = usuario };
                    new GravarRotinasAutomaticasGiverNaturezasOperacoes(db).Gravar(new MV_RotinasAutomaticasGiverNaturezasOperacoes { CodNaturezasOperacoes = 77 }, true);
                }

            using (var db = Abrir())
            {
                db.SessionUser = new SessionUser { Cod = 22 };
                Assert.Throws<RegraDeNegocioException>(() =>
                    new GravarRotinasAutomaticasGiverNaturezasOperacoes(db).Gravar(new MV_RotinasAutomaticasGiverNaturezasOperacoes { CodNaturezasOperacoes = 77 }, true));
                // Ordered so that the comparison does not depend on insertion order: exactly the
                // two users' rows, with no third row from the refused save.
                Assert.Equal(new int?[] { 21, 22 }, db.TAB_RotinasAutomaticasGiverNaturezasOperacoes.Where(n => n.CodNaturezasOperacoes == 77).Select(n => n.CodUsuarios).OrderBy(c => c).ToArray());
            }
        }
    }
}
