/*
 * Exercises the customers' financial position report and the customer registrations importer on
 * the ERP database of the SqlServerStub fixture; the constructor creates the needed tables from
 * the model's script. The report test seeds two customers with notes, receivable titles, payments,
 * an advance and cheques. It renders the report inside the web request RequisicaoWeb opens and
 * reads the document back from that request's session. A second test checks the message given when
 * the filter finds nothing. The import test writes a CSV sheet into the web app's temp folder and
 * points the importer's own connections at the fixture through ConexaoDoImportador. It then runs
 * the import and checks the progress status and the single row saved. HttpContext and
 * configuration are restored in finally blocks.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Reflection;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using System.Web.SessionState;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ImportadorDados.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Relatorios.Financeiro.PosicaoFinanceiraClientes;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The customers' financial position report built from its filter, and a customers' sheet
    /// imported by the data importer, on the context over the SQL Server stand-in.
    /// </summary>
    public class FinanceiroClientesTests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public FinanceiroClientesTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                // The statement does nothing when the database already exists, so each test's
                // constructor can run it against the shared fixture server.
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            // The IF OBJECT_ID guard in CriarTabelas lets every test's constructor pass this same
            // list again on the shared database.
            using (var db = Abrir())
                CriarTabelas(db, "TAB_Empresas", "TAB_Clientes", "TAB_Bancos", "TAB_NaturezaOperacao", "TAB_Notas", "TAB_NotasReferenciadas", "TAB_NotasCentrosCusto",
                    "TAB_FinanceiroTitulos", "TAB_FinanceiroTitulosPagamentos", "TAB_FinanceiroTitulosSituacao", "TAB_Cheques",
                    "TAB_UsuariosEmpresas", "TAB_UsuariosGruposUsuarios", "TAB_UsuariosNaturezaOperacao",
                    "TAB_Usuarios", "TAB_Cidades", "TAB_ClientesInscricoes", "TAB_ClientesAreas");
        }

        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        /// <summary>
        /// Creates the tables as the model describes them (the model's own CREATE TABLE script).
        /// </summary>
        private static void CriarTabelas(DataBaseEntities db, params string[] tabelas)
        {
            string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
            foreach (string tabela in tabelas)
            {
                // Every name here is looked up under the dbo schema. The lazy match stops at the
                // first ");", so only that table's statement is taken.
                var criar = Regex.Match(script, @"create table \[dbo\]\.\[" + tabela + @"\] \([\s\S]*?\);", RegexOptions.IgnoreCase);
                Assert.True(criar.Success, tabela);
                // The trailing semicolon is dropped so the CREATE runs as the body of the IF
                // guard.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL " + criar.Value.TrimEnd(';'));
            }
        }

        [Fact]
        public void PosicaoFinanceiraDoClienteTrazTitulosPagamentosAdiantamentosECheques()
        {
            int codCliente, codOutroCliente;
            using (var db = Abrir())
            {
                var cliente = new TAB_Clientes { Descricao = "AGROPECUARIA SUL" };
                var outro = new TAB_Clientes { Descricao = "CEREALISTA NORTE" };
                var banco = new TAB_Bancos { Descricao = "CAIXA INTERNO" };
                var venda = new TAB_NaturezaOperacao { Descricao = "VENDA DE MERCADORIAS", Tipo = true };
                db.Set<TAB_Clientes>().AddRange(new[] { cliente, outro });
                db.Set<TAB_Bancos>().Add(banco);
                db.Set<TAB_NaturezaOperacao>().Add(venda);
                // Links user 1 to company 1, the same pair the report's SessionUser is given
                // below.
                db.Set<TAB_UsuariosEmpresas>().Add(new TAB_UsuariosEmpresas { CodUsuarios = 1, CodEmpresas = 1 });
                // Saved before the notes are built so the generated Cod values exist for them to
                // refer to.
                db.SaveChanges();
                codCliente = cliente.Cod;
                codOutroCliente = outro.Cod;

                var nota = new TAB_Notas { CodEmpresas = 1, CodClientes = cliente.Cod, CodNaturezaOperacao = venda.Cod, NumeroNota = 4711, DataEmissao = new DateTime(2026, 3, 2), ValorContabil = 1000m, Situacao = "N" };
                var notaOutro = new TAB_Notas { CodEmpresas = 1, CodClientes = outro.Cod, CodNaturezaOperacao = venda.Cod, NumeroNota = 4712, DataEmissao = new DateTime(2026, 3, 2), ValorContabil = 50m, Situacao = "N" };
                db.Set<TAB_Notas>().AddRange(new[] { nota, notaOutro });
                db.SaveChanges();

                // The customer's receivables: 600 fully paid, and 400 with 150 paid. The open
                // balance is 400 - 150 = 250, the figure asserted later.
                var pago = new TAB_FinanceiroTitulos { Tipo = "R", CodEmpresas = 1, CodClientes = cliente.Cod, CodNotas = nota.Cod, Numero = "4711/1", Valor = 600m, ValorPago = 600m, DataEmissao = nota.DataEmissao, DataVencimento = new DateTime(2026, 4, 1) };
                var aberto = new TAB_FinanceiroTitulos { Tipo = "R", CodEmpresas = 1, CodClientes = cliente.Cod, CodNotas = nota.Cod, Numero = "4711/2", Valor = 400m, ValorPago = 150m, DataEmissao = nota.DataEmissao, DataVencimento = new DateTime(2026, 5, 1) };
                // The other customer's title 4712/1. The filter names only the first customer, so
                // this title must not appear.
                var doOutro = new TAB_FinanceiroTitulos { Tipo = "R", CodEmpresas = 1, CodClientes = outro.Cod, CodNotas = notaOutro.Cod, Numero = "4712/1", Valor = 50m, ValorPago = 0m, DataEmissao = notaOutro.DataEmissao };
                // Tipo "P" with Adiantamento 1 is the advance the report is expected to list under
                // its number ADT-77.
                var adiantamento = new TAB_FinanceiroTitulos { Tipo = "P", Adiantamento = 1, CodEmpresas = 1, CodClientes = cliente.Cod, Numero = "ADT-77", Valor = 300m, ValorPago = 0m, DataEmissao = new DateTime(2026, 3, 5) };
                db.Set<TAB_FinanceiroTitulos>().AddRange(new[] { pago, aberto, doOutro, adiantamento });
                db.SaveChanges();

                // Payment rows: the paid title's 600 with 6 of interest, and the open title's
                // partial 150. Their Historico texts and the bank's description are searched in
                // the output.
                db.Set<TAB_FinanceiroTitulosPagamentos>().AddRange(new[]
                {
                    new TAB_FinanceiroTitulosPagamentos { CodFinanceiroTitulos = pago.Cod, CodBancos = banco.Cod, Data = new DateTime(2026, 4, 3), Valor = 600m, Juros = 6m, Historico = "PAGTO PARCELA 1" },
                    new TAB_FinanceiroTitulosPagamentos { CodFinanceiroTitulos = aberto.Cod, CodBancos = banco.Cod, Data = new DateTime(2026, 4, 20), Valor = 150m, Historico = "PAGTO PARCIAL 2" }
                });
                // Due dates are relative to today so the overdue and still-to-fall-due split holds
                // on any run: 80 three days past, 120 in twenty days. The 999 cheque is settled
                // and must be left out.
                db.Set<TAB_Cheques>().AddRange(new[]
                {
                    new TAB_Cheques { Tipo = "R", CodClientes = cliente.Cod, CodEmpresas = 1, Valor = 80m, Vencimento = DateTime.Today.AddDays(-3), Liquidado = false },
                    new TAB_Cheques { Tipo = "R", CodClientes = cliente.Cod, CodEmpresas = 1, Valor = 120m, Vencimento = DateTime.Today.AddDays(20), Liquidado = false },
                    new TAB_Cheques { Tipo = "R", CodClientes = cliente.Cod, CodEmpresas = 1, Valor = 999m, Vencimento = DateTime.Today.AddDays(-30), Liquidado = true }
                });
                db.SaveChanges();
            }

            // The returned action puts the saved configuration back and is called in finally.
            var configuracao = RequisicaoWeb.GuardaConfiguracao();
            // The session returned here is where the test later looks for the rendered document.
            var sessao = RequisicaoWeb.AbrirComSessao("financeiro2", "Relatorio.aspx");
            try
            {
                using (var db = Abrir())
                {
                    // User 1 of company 1, the pair linked in TAB_UsuariosEmpresas above.
                    db.SessionUser = new SessionUser { Cod = 1, CodEmpresa = 1 };
                    var filtros = new FiltrosPosicaoFinanceiraClientes
                    {
                        CodClientes = new List<int> { codCliente },
                        Clientes = new List<string> { "AGROPECUARIA SUL" },
                        Tipo = 2,
                        MostrarResumoCheques = true,
                        AnaliseAdiantamentos = "True",
                        ModoImpressao = Jalritor.Util.ModoImpressao.WORD
                    };
                    // The result of Gerar is not used; the output is read from the session
                    // instead.
                    new PosicaoFinanceiraClientes(null, db).Gerar(filtros);
                }

                // Single requires exactly one MemoryStream among the session's values. Its bytes
                // are read as UTF-8.
                var relatorio = Encoding.UTF8.GetString(Enumerable.Range(0, sessao.Count).Select(i => sessao[i]).OfType<MemoryStream>().Single().ToArray());

                Assert.Contains("PAGTO PARCELA 1", relatorio);
                Assert.Contains("PAGTO PARCIAL 2", relatorio);
                Assert.Contains("CAIXA INTERNO", relatorio);
                // No trace of the other customer's note number 4712 or of its title.
                Assert.DoesNotContain("4712", relatorio);
                // Only the open title's 250 is owed: the paid title's balance is 0, and the open
                // title counts once although it has a payment row.
                Assert.Contains(string.Format("<dd>{0:N}</dd>", 250m), relatorio);
                // The advance the customer holds, and the cheques not yet settled: 80 overdue, 120
                // still to fall due, the settled one left out.
                Assert.Contains("ADT-77", relatorio);
                // Cheque summary cells: count 2, 80 overdue, 120 still to fall due, 200 in total.
                // The decimal literals carry four decimal places, so string.Format writes them the
                // same way.
                Assert.Contains(string.Format("<td>{0}</td><td>{1}</td><td>{2}</td><td>{3}</td>", 2, 80.0000m, 120.0000m, 200.0000m), relatorio);
                // The settled cheque's 999 appears nowhere in the document.
                Assert.DoesNotContain("999", relatorio);
            }
            finally
            {
                // Cleared before the configuration is restored, so no later test runs inside this
                // request.
                HttpContext.Current = null;
                configuracao();
            }
        }

        [Fact]
        public void PosicaoFinanceiraSemTitulosNoFiltroAvisaQueNadaFoiEncontrado()
        {
            using (var db = Abrir())
            {
                db.SessionUser = new SessionUser { Cod = 1, CodEmpresa = 1 };
                // Cod -5 matches no customer, so the report has no titles to show.
                var filtros = new FiltrosPosicaoFinanceiraClientes { CodClientes = new List<int> { -5 }, Clientes = new List<string> { "NINGUEM" }, Tipo = 2 };
                // An empty result is reported as a RegraDeNegocioException carrying this message,
                // not as an empty document.
                var erro = Assert.Throws<RegraDeNegocioException>(() => new PosicaoFinanceiraClientes(null, db).Gerar(filtros));
                Assert.Equal("Nenhum registro encontrado.", erro.Message);
            }
        }
    
        /// <summary>
        /// The importer opens its own contexts: on the connection string named DataBaseEntities
        /// (the web host's Web.config holds it) and, for the audit, on the server the conn.xml
        /// beside the program names. Both point at the stand-in while the test runs; the returned
        /// action puts things back.
        /// </summary>
        private Action ConexaoDoImportador()
        {
            var conexoes = ConfigurationManager.ConnectionStrings;
            // ConfigurationManager.ConnectionStrings is read-only at run time. Every private
            // instance bool whose name contains "readonly", on the collection's type or any base
            // type, is set to false so the Remove and Add below are allowed.
            for (var tipo = conexoes.GetType(); tipo != null; tipo = tipo.BaseType)
                foreach (var campo in tipo.GetFields(BindingFlags.Instance | BindingFlags.NonPublic).Where(c => c.FieldType == typeof(bool) && c.Name.IndexOf("readonly", StringComparison.OrdinalIgnoreCase) >= 0))
                    campo.SetValue(conexoes, false);
            // Removed first so Add does not meet a second entry with the same name.
            conexoes.Remove("DataBaseEntities");
            conexoes.Add(new ConnectionStringSettings("DataBaseEntities", _servidor.ConnectionString("ERP"), "System.Data.SqlClient"));
            // Entity Framework keeps the connection strings it read at its start: it is handed
            // the collection with this one.
            var appConfig = typeof(System.Data.Entity.DbContext).Assembly.GetType("System.Data.Entity.Internal.AppConfig");
            // Entity Framework's internal AppConfig holds a static default instance. The previous
            // one is kept for the restore action before it is replaced.
            var padrao = appConfig.GetField("_defaultInstance", BindingFlags.Static | BindingFlags.NonPublic);
            object anterior = padrao.GetValue(null);
            // The new instance is built through the non-public constructor that takes the edited
            // connection-string collection.
            padrao.SetValue(null, Activator.CreateInstance(appConfig, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public, null, new object[] { conexoes }, null));

            // The audit server is the fixture's port on the loopback address, with the ERP
            // database added below.
            var conn = new Jalritor.Util.Conn.Connection { Server = "127.0.0.1," + _servidor.Port, User = "sa", Password = "x" };
            conn.DataBase.Add(new Jalritor.Util.Conn.DataBase { DataBaseName = "ERP" });
            // Write saves the file at CaminhoArquivoConn, which the restore action deletes.
            conn.Write();
            return () =>
            {
                // Undoes the steps: the file, then the added connection string, then the previous
                // AppConfig instance. The read-only flags stay cleared.
                File.Delete(conn.CaminhoArquivoConn);
                conexoes.Remove("DataBaseEntities");
                padrao.SetValue(null, anterior);
            };
        }

        [Fact]
        public void InscricoesDosClientesImportadasDaPlanilhaERecusadaADeClienteDesconhecido()
        {
            var configuracao = RequisicaoWeb.GuardaConfiguracao();
            int codCliente;
            using (var db = Abrir())
            {
                // Empties the table first because the test ends by requiring exactly one
                // registration row.
                db.Database.ExecuteSqlCommand("DELETE FROM TAB_ClientesInscricoes");
                var usuario = new TAB_Usuarios();
                var cliente = new TAB_Clientes { Descricao = "FAZENDA SANTA LUZIA", CPF = "52998224725" };
                var cidade = new TAB_Cidades { Descricao = "CRUZ ALTA", CodCidadeIBGE = 4306106 };
                db.Set<TAB_Usuarios>().Add(usuario);
                db.Set<TAB_Clientes>().Add(cliente);
                db.Set<TAB_Cidades>().Add(cidade);
                db.SaveChanges();
                codCliente = cliente.Cod;
                // Drops any current request before a new one with a session is opened.
                HttpContext.Current = null;
                RequisicaoWeb.AbrirComSessao("financeiro2", "Relatorio.aspx");
                // The user's Cod is stored under ChaveUsuarioApi and also forms the sheet's file
                // name, Planilha_ClientesInscricoes_{Cod}.csv, so both refer to the same user.
                HttpContext.Current.Items[DataBaseEntities.ChaveUsuarioApi] = usuario.Cod;

                // MapPath resolves the app-relative temp folder under the request's root.
                // CreateDirectory does nothing if the folder already exists.
                string pasta = HttpContext.Current.Server.MapPath("~/Arquivos/Temp/");
                Directory.CreateDirectory(pasta);
                // A semicolon-separated sheet with a header row. The first data row's CPF/CNPJ,
                // with its dots and dash removed, is the seeded customer's CPF; the second row's
                // belongs to no customer.
                File.WriteAllLines(Path.Combine(pasta, "Planilha_ClientesInscricoes_" + usuario.Cod + ".csv"), new[]
                {
                    "Código;CPF/CNPJ;Inscrição Estadual;Descrição;Endereço;Número;Complemento;Bairro;IBGE;Cidade;CEP;CAEPF;Liminar;Funrural;Inativo",
                    ";529.982.247-25;1790012345;SEDE;ESTRADA GERAL;km 12;;INTERIOR;4306106;;98.005-000;;;1;0",
                    ";111.444.777-35;1790099999;OUTRA;RUA B;10;;CENTRO;4306106;;98005000;;;1;0"
                }, Encoding.UTF8);
            }

            // From here until restaurar runs, the importer's own contexts reach the fixture's ERP
            // database.
            Action restaurar = ConexaoDoImportador();
            try
            {
                var contexto = HttpContext.Current;
                string guid = "importacao_inscricoes";
                // The GUID string names this import, and its progress is read back under the same
                // key.
                new ClientesInscricoes().ImportarArquivo(guid, Acao.Importar, contexto, Encoding.UTF8);

                // The status is read from the same HttpContext the import ran in.
                var status = ProgressBar.RetornaStatusProgresso(guid, contexto);
                Assert.Equal("Inscrições importadas com sucesso!", status.Mensagem);
                // The second row's customer is in no register: logged, and the import goes on.
                Assert.Contains("Cliente não encontrado para o CPF/CNPJ 11144477735", status.Log.ToString());
                using (var db = Abrir())
                {
                    // Single also shows that the row for the unknown customer was not saved.
                    var inscricao = db.TAB_ClientesInscricoes.Single();
                    Assert.Equal(codCliente, inscricao.CodClientes);
                    Assert.Equal("1790012345", inscricao.Inscricao);
                    Assert.Equal("ESTRADA GERAL", inscricao.Endereco);
                    // The CEP is stored as digits only, without the dot and dash the sheet has.
                    Assert.Equal("98005000", inscricao.CEP);
                    // The city is found by the sheet's IBGE code; the sheet's Cidade column is
                    // empty.
                    Assert.Equal(db.TAB_Cidades.Single(c => c.CodCidadeIBGE == 4306106).Cod, inscricao.CodCidades);
                }
            }
            finally
            {
                restaurar();
                HttpContext.Current = null;
                configuracao();
            }
        }
    }
}
