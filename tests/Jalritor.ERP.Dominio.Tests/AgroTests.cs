/*
 * Runs ERP domain rules against a real database on the SqlServerStub that the class's tests share.
 * The rules cover impurity discounts, route stops, seed packages, royalty credit write-offs of
 * loads and billing authorisation items, the sales profitability report, plot activities, import
 * expenses, a technical responsible's certificate, task confirmation and two pesticide integration
 * checks. The constructor runs before every test and creates only the database and tables still
 * missing, so rows outlive each test. Each step opens its own DataBaseEntities, so checks read
 * what was saved. The royalty tests point the grain configuration at ServicoRoyalties, a local
 * HTTP listener that records each call.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agro.AtividadesTalhoes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agro.AtividadesTalhoes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Comex.Processos.FinanceiroDespesas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Comex.Processos.FinanceiroDespesas.DespesasIdentificadores;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Comex.Processos.FinanceiroDespesas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.AutorizacaoFaturamento;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Romaneio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.Localidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ResponsavelTecnico;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ResponsavelTecnico.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Tarefas.Tarefas;
using Jalritor.ERP.Dominio.Repositorio.ModelAgro;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Relatorios.Graos.ContratosVendaRentabilidade;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Frota.Rotas.Pontos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using SqlServer.Tests;
using Xunit;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza.Enumerados;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// Rules of the grain and fleet areas on the context over the SQL Server stand-in: an impurity
    /// discount table saved once and refused as a duplicate, a route's stops reordered, and a seed
    /// sale quantity checked against whole packages.
    /// </summary>
    public class AgroTests : IClassFixture<SqlServerStub>
    {
        /// <summary>
        /// IClassFixture shares this server with every test of the class, so rows one test writes
        /// are still there for the next.
        /// </summary>
        private readonly SqlServerStub _servidor;

        public AgroTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            // The stub's plain connection string reaches the server without naming a database, and
            // that is where ERP can be created.
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                // The guard lets the constructor run before each test without failing on the
                // database made the first time.
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                // These two tables are written out by hand, not taken from the model's script, and
                // each has its own existence guard.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_DescontosImpurezas') IS NULL CREATE TABLE TAB_DescontosImpurezas (Cod int IDENTITY(1,1) PRIMARY KEY, Descricao varchar(200) NULL, TipoImpureza tinyint NOT NULL, CodCulturasTipos int NOT NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('frota.TAB_Rotas_Pontos') IS NULL CREATE TABLE frota.TAB_Rotas_Pontos (Cod int IDENTITY(1,1) PRIMARY KEY, Latitude numeric(18,4) NULL, Longitude numeric(18,4) NULL, CodRotas int NOT NULL, CodCidades int NULL, Sequencia int NULL)");
                // Tables the tests use through the model are created from the model's own script,
                // each one only if it is still absent.
                CriarTabelas(db, "TAB_Produtos", "TAB_ProdutosGrupos", "TAB_Embalagens");
                CriarTabelas(db, "TAB_Romaneios", "TAB_Empresas", "TAB_Clientes", "TAB_ConfiguradorGraos", "TAB_ContratosGraos", "TAB_ContratosGraosCPR", "TAB_ContratosGraosCPRFormas", "TAB_ContratosGraosReferenciasContratosGraosCPR",
                    "TAB_AutorizacaoFaturamentoNew", "TAB_AutorizacaoFaturamentoNewItens", "TAB_ComexProcessosFinanceiroDespesas", "TAB_ComexDespesasIdentificadores", "TAB_ComexDespesasIdentificadoresDespesas",
                    "agro.TAB_AtividadesTalhoes", "agrotoxico.TAB_ART", "TAB_Tarefas", "TAB_TarefasTipos", "TAB_ConfiguradorGeral", "TAB_Culturas");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_Auditoria') IS NULL CREATE TABLE TAB_Auditoria (Cod int IDENTITY(1,1) PRIMARY KEY, Acao varchar(15) NULL, Texto varchar(2000) NULL, Objeto varchar(100) NULL, Chave varchar(30) NULL, Pagina varchar(100) NULL, CodUsuarios int NOT NULL, CodigoUsuarioPortal int NULL, Data datetime NOT NULL, IP varchar(20) NULL)");
            }
        }

        /// <summary>
        /// Each call gives a new context on the stub's ERP database.
        /// </summary>
        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        /// <summary>
        /// Creates the tables as the model describes them (the model's own CREATE TABLE script),
        /// leaving out the keys between tables.
        /// </summary>
        private static void CriarTabelas(DataBaseEntities db, params string[] tabelas)
        {
            // The script holds a CREATE TABLE for each table of the model and then its keys as
            // separate statements, so one table's statement can be cut out of it.
            string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
            foreach (string tabela in tabelas)
            {
                // "agro.TAB_X" names a table of another schema than dbo.
                string[] partes = tabela.Contains(".") ? tabela.Split('.') : new[] { "dbo", tabela };
                // The lazy match stops at the first ");" after the name, which ends that table's
                // CREATE TABLE. For "agro.TAB_AtividadesTalhoes" it looks for create table
                // [agro].[TAB_AtividadesTalhoes] (...); and a name with no dot is looked for under
                // [dbo].
                var criar = Regex.Match(script, @"create table \[" + partes[0] + @"\]\.\[" + partes[1] + @"\] \([\s\S]*?\);", RegexOptions.IgnoreCase);
                // The table's name is the failure message, so a failed match shows which table the
                // model lacks.
                Assert.True(criar.Success, tabela);
                // The semicolon is cut so the statement can follow the IF guard, which skips
                // tables already made.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL " + criar.Value.TrimEnd(';'));
            }
        }

        [Fact]
        public void DescontoImpurezaGravadoUmaVezERecusadoComoRepetido()
        {
            var mv = new MV_DescontoImpureza { Descricao = "Soja padrão", TipoImpureza = TipoImpureza.Ardido, CodCulturasTipos = 3 };
            int cod;
            // The save gets a context of its own, so the read below comes from the database and
            // not from tracked entities.
            using (var db = Abrir())
                cod = new GravarDescontoImpureza(db).Gravar(mv).Cod;

            // A nonzero Cod shows that the identity column gave the row a key.
            Assert.NotEqual(0, cod);
            using (var db = Abrir())
            {
                Assert.Equal(TipoImpureza.Ardido, db.TAB_DescontosImpurezas.Single(d => d.Cod == cod).TipoImpureza);
                // Saving the same values again, on a context that already sees the saved row, is
                // refused.
                var erro = Assert.Throws<RegraDeNegocioException>(() => new GravarDescontoImpureza(db).Gravar(new MV_DescontoImpureza { Descricao = "Soja padrão", TipoImpureza = TipoImpureza.Ardido, CodCulturasTipos = 3 }));
                Assert.Contains("já cadastrada", erro.Message);
            }
        }

        [Fact]
        public void PontoMovidoParaOInicioEmpurraOsOutrosDaRota()
        {
            int[] cods;
            using (var db = Abrir())
            {
                // Route 9's rows are cleared first, because the shared database may still hold
                // them from an earlier run.
                db.Database.ExecuteSqlCommand("DELETE FROM frota.TAB_Rotas_Pontos WHERE CodRotas = 9");
                // Cities 101, 102 and 103 get sequences 1, 2 and 3.
                for (int seq = 1; seq <= 3; seq++)
                    db.Database.ExecuteSqlCommand("INSERT INTO frota.TAB_Rotas_Pontos (CodRotas, CodCidades, Sequencia) VALUES (9, @p0, @p1)", 100 + seq, seq);
                // The point codes come out in sequence order, so cods[0] is city 101 and cods[2]
                // is city 103.
                cods = db.frota_TAB_Rotas_Pontos.Where(p => p.CodRotas == 9).OrderBy(p => p.Sequencia).Select(p => p.Cod).ToArray();
            }

            // This moves the third point into the first point's place on route 9.
            using (var db = Abrir())
                new ReordenarRotasPontos(db).Reordenar(cods[2], cods[0], 9);

            using (var db = Abrir())
            {
                var ordem = db.frota_TAB_Rotas_Pontos.Where(p => p.CodRotas == 9).OrderBy(p => p.Sequencia).Select(p => p.CodCidades).ToArray();
                // City 103 takes the first place and the other two move down one place in their
                // old order, giving 103, 101, 102.
                Assert.Equal(new int?[] { 103, 101, 102 }, ordem);
            }
        }
    
        [Fact]
        public void SementeVendidaForaDeEmbalagemFechadaEhIncompativel()
        {
            int codProduto, codEmbalagem;
            using (var db = Abrir())
            {
                // The group blocks sale quantities that don't fit its packages and uses package
                // control, and the rule below reaches it through the product.
                var grupo = new TAB_ProdutosGrupos { Descricao = "SEMENTES", BloquearVendasQuantidadesDiferentesEmbalagem = true, Classificacao = 2, UtilizaControleDeEmbalagens = true };
                db.Set<TAB_ProdutosGrupos>().Add(grupo);
                var embalagem = new TAB_Embalagens { Descricao = "SACO 2,5", Tipo = 1, Quantidade = 2.5m };
                db.Set<TAB_Embalagens>().Add(embalagem);
                // The group is saved first so its Cod exists for the product.
                db.SaveChanges();
                var produto = new TAB_Produtos { Descricao = "SOJA SEMENTE", CodProdutosGrupos = grupo.Cod };
                db.Set<TAB_Produtos>().Add(produto);
                db.SaveChanges();
                codProduto = produto.Cod;
                codEmbalagem = embalagem.Cod;
            }

            using (var db = Abrir())
            {
                var regra = new Embalagens(db);
                // 61 over 2.5 is 24.4 packages, which is not whole, so the quantity is
                // incompatible and the call returns true.
                Assert.True(regra.ValidarQuantidadePorIncompativelEmbalagem(codProduto, codEmbalagem, 61m));
                // 75 over 2.5 is exactly 30 packages, so the call returns false.
                Assert.False(regra.ValidarQuantidadePorIncompativelEmbalagem(codProduto, codEmbalagem, 75m));
            }
        }
    
        /// <summary>
        /// Answers the royalty credit service's calls on 127.0.0.1 (the consumption post and the
        /// status query), keeping the bodies it got, until disposed.
        /// </summary>
        private sealed class ServicoRoyalties : IDisposable
        {
            private readonly HttpListener _ouvinte = new HttpListener();
            /// <summary>
            /// Each entry holds the method, the path and the body of one call, and the test reads
            /// it after the rule has returned.
            /// </summary>
            public readonly List<string> Requisicoes = new List<string>();
            public string Url { get; }

            public ServicoRoyalties(Func<string, string> resposta)
            {
                // Binding to port 0 makes the system pick a free port, which is read and then
                // released so HttpListener can take it.
                var socket = new TcpListener(IPAddress.Loopback, 0);
                socket.Start();
                int porta = ((IPEndPoint)socket.LocalEndpoint).Port;
                socket.Stop();
                Url = $"http://127.0.0.1:{porta}/";
                _ouvinte.Prefixes.Add(Url);
                _ouvinte.Start();
                // One call is served at a time on a background thread, so the thread doesn't keep
                // the test process alive.
                new Thread(() =>
                {
                    while (_ouvinte.IsListening)
                    {
                        HttpListenerContext contexto;
                        // Closing the listener makes GetContext throw, and that ends the thread.
                        try { contexto = _ouvinte.GetContext(); } catch { return; }
                        string corpo;
                        using (var leitor = new StreamReader(contexto.Request.InputStream, Encoding.UTF8)) corpo = leitor.ReadToEnd();
                        // The answer is chosen by method and path only, for example "POST
                        // /consume" or "GET /status/BX-77".
                        string caminho = contexto.Request.HttpMethod + " " + contexto.Request.Url.AbsolutePath;
                        lock (Requisicoes) Requisicoes.Add(caminho + " " + corpo);
                        var bytes = Encoding.UTF8.GetBytes(resposta(caminho));
                        contexto.Response.ContentType = "application/json";
                        // The length is set before the body is written, so the client gets a body
                        // of known size.
                        contexto.Response.ContentLength64 = bytes.Length;
                        contexto.Response.OutputStream.Write(bytes, 0, bytes.Length);
                        contexto.Response.Close();
                    }
                }) { IsBackground = true }.Start();
            }

            /// <summary>
            /// Closing stops the listener, and with it the thread's loop.
            /// </summary>
            public void Dispose() => _ouvinte.Close();
        }

        [Fact]
        public void RomaneioBaixaCreditosRoyaltiesDaMatrizEGuardaOStatusConfirmado()
        {
            // The consume call answers with a write-off id, and every other call, such as the
            // status query, answers that the write-off is registered with a quantity of 30000.
            using (var servico = new ServicoRoyalties(caminho => caminho.StartsWith("POST /consume")
                ? "{\"status\":\"SUCCESS\",\"result\":\"BX-77\",\"message\":\"\"}"
                : "{\"status\":\"SUCCESS\",\"result\":[{\"status\":\"REGISTERED\",\"quantity\":\"30000\",\"creation_date\":\"2026-03-10\"}]}"))
            {
                int codRomaneio;
                using (var db = Abrir())
                {
                    // Old rows are removed so that the only grain configuration is the one holding
                    // this test's listener address, which changes with each test.
                    db.Database.ExecuteSqlCommand("DELETE FROM TAB_ConfiguradorGraos");
                    db.Set<TAB_ConfiguradorGraos>().Add(new TAB_ConfiguradorGraos { URLConsumoBaixaCreditosRoyaltiesRalsarex = servico.Url, AccessTokenBaixaCreditosRoyaltiesRalsarex = "token", UsuarioBaixaCreditosRoyaltiesRalsarex = "armazem" });
                    // The CNPJ ending in 0001 is the head office and the load is issued by the
                    // other branch, and the request must name both.
                    var matriz = new TAB_Empresas { CNPJ = "44.555.666/0001-28" };
                    var filial = new TAB_Empresas { CNPJ = "44.555.666/0003-90" };
                    var produtor = new TAB_Clientes { Descricao = "PRODUTOR RURAL", CPF = "123.456.789-09" };
                    db.Set<TAB_Empresas>().Add(matriz);
                    db.Set<TAB_Empresas>().Add(filial);
                    db.Set<TAB_Clientes>().Add(produtor);
                    db.SaveChanges();
                    // The net weight of 30000 is what the consume call has to carry as qty.
                    var romaneio = new TAB_Romaneios { CodEmpresas = filial.Cod, CodClientes = produtor.Cod, CodProdutos = 1, Numero = 501, Safra = 2026, DataEmissao = DateTime.Today, PesoLiquido = 30000 };
                    db.Set<TAB_Romaneios>().Add(romaneio);
                    db.SaveChanges();
                    codRomaneio = romaneio.Cod;
                }

                // Baixar posts the consumption and then queries the status of the id it got back.
                using (var db = Abrir())
                    new BaixaCreditosRoyaltiesRalsarexRomaneio(db).Baixar(codRomaneio);

                string consumo = servico.Requisicoes.First(r => r.StartsWith("POST /consume"));
                Assert.Contains("\"partnerDocNumber\":\"44.555.666/0003-90\"", consumo);
                Assert.Contains("\"matrixDocNumber\":\"44.555.666/0001-28\"", consumo);
                Assert.Contains("\"growerDocNumber\":\"123.456.789-09\"", consumo);
                Assert.Contains("\"qty\":30000", consumo);
                // The status query uses the id that the consume call returned.
                Assert.Contains(servico.Requisicoes, r => r.StartsWith("GET /status/BX-77"));
                using (var db = Abrir())
                {
                    var romaneio = db.TAB_Romaneios.Single(r => r.Cod == codRomaneio);
                    // The load stores the id, the registration flag, the status, and the quantity
                    // and date from the status answer.
                    Assert.Equal("BX-77", romaneio.IDBaixaCreditosRoyaltiesRalsarex);
                    Assert.True(romaneio.RegistrarBaixaCreditosRoyaltiesRalsarex);
                    Assert.Equal((byte)Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Status.ConfirmadoRegistro, romaneio.StatusBaixaCreditosRoyaltiesRalsarex);
                    Assert.Equal(30000, romaneio.QuantidadeBaixaCreditosRoyaltiesRalsarex);
                    Assert.Equal(new DateTime(2026, 3, 10), romaneio.DataBaixaCreditosRoyaltiesRalsarex);
                }
            }
        }
    
        [Fact]
        public void RentabilidadeDosContratosDeVendaTrazACompraCPRReferenciadaEOPrecoMedioDeCompra()
        {
            int codProduto;
            using (var db = Abrir())
            {
                var produto = new TAB_Produtos { Descricao = "SOJA EM GRAOS", PesoSaco = 60m };
                var comprador = new TAB_Clientes { Descricao = "TRADING COMPRADORA" };
                var produtor = new TAB_Clientes { Descricao = "FAZENDA BOA VISTA" };
                var referencia = new TAB_ContratosGraosCPRFormas { Descricao = "VENDA COM CPR", ReferenciarContratosCompraCPR = true };
                var simples = new TAB_ContratosGraosCPRFormas { Descricao = "VENDA SIMPLES", ReferenciarContratosCompraCPR = false };
                db.Set<TAB_Produtos>().Add(produto);
                db.Set<TAB_Clientes>().Add(comprador);
                db.Set<TAB_Clientes>().Add(produtor);
                db.Set<TAB_ContratosGraosCPRFormas>().Add(referencia);
                db.Set<TAB_ContratosGraosCPRFormas>().Add(simples);
                db.SaveChanges();
                codProduto = produto.Cod;

                // CV-901 uses the form that references CPR purchases and CV-902 uses the form that
                // doesn't, so only CV-901 can bring a CPR into the report.
                var venda = new TAB_ContratosGraos { CodEmpresas = 1, CodClientes = comprador.Cod, CodProdutos = produto.Cod, CodContratosGraosCPRFormas = referencia.Cod, Numero = "CV-901", Safra = "2026", Data = DateTime.Today, Quantidade = 60000m, ValorUnitario = 150m };
                var vendaSemReferencia = new TAB_ContratosGraos { CodEmpresas = 1, CodClientes = comprador.Cod, CodProdutos = produto.Cod, CodContratosGraosCPRFormas = simples.Cod, Numero = "CV-902", Safra = "2026", Data = DateTime.Today, Quantidade = 6000m, ValorUnitario = 150m };
                // A CPR of 30000 kg at 120 a sack is bought from the farm, and its link to CV-901
                // is added below once both rows have keys.
                var cpr = new TAB_ContratosGraosCPR { CodEmpresas = 1, CodClientes = produtor.Cod, CodProdutos = produto.Cod, Quantidade = 30000, ValorSaca = 120m, DataVencimento = DateTime.Today.AddMonths(3) };
                db.Set<TAB_ContratosGraos>().Add(venda);
                db.Set<TAB_ContratosGraos>().Add(vendaSemReferencia);
                db.Set<TAB_ContratosGraosCPR>().Add(cpr);
                db.SaveChanges();
                // The link row needs the keys saved just above.
                db.Set<TAB_ContratosGraosReferenciasContratosGraosCPR>().Add(new TAB_ContratosGraosReferenciasContratosGraosCPR { CodContratosGraos = venda.Cod, CodContratosGraosCPR = cpr.Cod });
                db.SaveChanges();
            }

            string relatorio;
            using (var db = Abrir())
            {
                // The report runs for a logged user of company 1, the company the contracts belong
                // to.
                db.SessionUser = new SessionUser { Cod = 1, CodEmpresa = 1 };
                var filtros = new FiltrosContratosVendaRentabilidade { CodEmpresas = new List<int> { 1 }, Empresas = new List<string> { "1" }, CodProdutos = codProduto, Produto = "SOJA EM GRAOS", ModoImpressao = Jalritor.Util.ModoImpressao.WORD };
                // In WORD mode the report comes back as bytes of markup, which are read here as
                // UTF-8 text.
                relatorio = Encoding.UTF8.GetString(new ContratosVendaRentabilidade(null, db).GerarBytes(filtros));
            }

            Assert.Contains("CV-901", relatorio);
            // The sale under the form without CPR references is left out of the report.
            Assert.DoesNotContain("CV-902", relatorio);
            // The CPR's producer appears in the report beside the sale that references it.
            Assert.Contains("FAZENDA BOA VISTA", relatorio);
            // The sale of 60,000 kg carries the 30,000 kg bought under the CPR at 120 a 60 kg sack:
            // 60,000 paid, 120 a sack on average.
            Assert.Contains(string.Format("<td>30000</td><td>{0}</td><td>{1}</td>", 120.00m, 60000.00m), relatorio);
        }
    
        [Fact]
        public void AutorizacaoFaturamentoBaixaCreditosDoItemComClienteEQuantidade()
        {
            // The consume call returns the id AF-31 and the status query reports 12000 registered.
            using (var servico = new ServicoRoyalties(caminho => caminho.StartsWith("POST /consume")
                ? "{\"status\":\"SUCCESS\",\"result\":\"AF-31\",\"message\":\"\"}"
                : "{\"status\":\"SUCCESS\",\"result\":[{\"status\":\"REGISTERED\",\"quantity\":\"12000\",\"creation_date\":\"2026-04-02\"}]}"))
            {
                int codItem;
                using (var db = Abrir())
                {
                    db.Database.ExecuteSqlCommand("DELETE FROM TAB_ConfiguradorGraos");
                    db.Set<TAB_ConfiguradorGraos>().Add(new TAB_ConfiguradorGraos { URLConsumoBaixaCreditosRoyaltiesRalsarex = servico.Url, AccessTokenBaixaCreditosRoyaltiesRalsarex = "token", UsuarioBaixaCreditosRoyaltiesRalsarex = "armazem" });
                    var empresa = new TAB_Empresas { CNPJ = "77.888.999/0001-10" };
                    // The client has a CNPJ and no CPF, so the CNPJ is the grower document sent.
                    var cliente = new TAB_Clientes { Descricao = "AGROPECUARIA SUL", CNPJ = "12.345.678/0001-95" };
                    db.Set<TAB_Empresas>().Add(empresa);
                    db.Set<TAB_Clientes>().Add(cliente);
                    db.SaveChanges();
                    // The authorisation and the item are saved in turn, because each needs the
                    // previous one's key.
                    var autorizacao = new TAB_AutorizacaoFaturamentoNew { CodEmpresas = empresa.Cod, CodClientes = cliente.Cod };
                    db.Set<TAB_AutorizacaoFaturamentoNew>().Add(autorizacao);
                    db.SaveChanges();
                    var item = new TAB_AutorizacaoFaturamentoNewItens { CodAutorizacaoFaturamentoNew = autorizacao.Cod, Quantidade = 12000m };
                    db.Set<TAB_AutorizacaoFaturamentoNewItens>().Add(item);
                    db.SaveChanges();
                    codItem = item.Cod;
                }

                // The write-off starts from the item's code alone, and the company, client and
                // quantity are reached through its authorisation.
                using (var db = Abrir())
                    new BaixaCreditosRoyaltiesRalsarexAutorizacaoFaturamento(db).Baixar(codItem);

                string consumo = servico.Requisicoes.First(r => r.StartsWith("POST /consume"));
                Assert.Contains("\"partnerDocNumber\":\"77.888.999/0001-10\"", consumo);
                Assert.Contains("\"growerDocNumber\":\"12.345.678/0001-95\"", consumo);
                // The item's quantity of 12000 is sent as qty.
                Assert.Contains("\"qty\":12000", consumo);
                using (var db = Abrir())
                {
                    var item = db.TAB_AutorizacaoFaturamentoNewItens.Single(i => i.Cod == codItem);
                    Assert.Equal("AF-31", item.IDBaixaCreditosRoyaltiesRalsarex);
                    // The REGISTERED answer becomes ConfirmadoRegistro on the item.
                    Assert.Equal((byte)Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Status.ConfirmadoRegistro, item.StatusBaixaCreditosRoyaltiesRalsarex);
                    Assert.Equal(12000, item.QuantidadeBaixaCreditosRoyaltiesRalsarex);
                }
                // The write-off stands registered, so the check of its cancellation fails.
                using (var db = Abrir())
                    Assert.Equal("Status da baixa diferente de cancelado.", Assert.Throws<Exception>(() => new Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.BaixaCreditosRoyaltiesRalsarex(db)
                        .VerificarStatusAutorizacaoFaturamentoItem(codItem, new Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades.StatusBaixa(), true)).Message);
            }
        }

        /// <summary>
        /// The batch checks of the billing authorisation items (with their default arguments) and
        /// of the loads query the service only for what has a write-off id, and update those.
        /// </summary>
        [Fact]
        public void VerificacaoEmLoteDosCreditosRoyaltiesConsultaSoOQueTemIdentificador()
        {
            // Every call gets the same registered answer, so the test checks only which records
            // the batches query at all.
            using (var servico = new ServicoRoyalties(caminho => "{\"status\":\"SUCCESS\",\"result\":[{\"status\":\"REGISTERED\",\"quantity\":\"12000\",\"creation_date\":\"2026-04-02\"}]}"))
            {
                int codItemSemId, codItemComId, codRomaneioSemId, codRomaneioComId;
                using (var db = Abrir())
                {
                    db.Database.ExecuteSqlCommand("DELETE FROM TAB_ConfiguradorGraos");
                    // Resetting the statuses and flags takes rows left by earlier tests out of
                    // both batches, so only this test's records can be queried.
                    db.Database.ExecuteSqlCommand("UPDATE TAB_AutorizacaoFaturamentoNewItens SET StatusBaixaCreditosRoyaltiesRalsarex = 0");
                    db.Database.ExecuteSqlCommand("UPDATE TAB_Romaneios SET RegistrarBaixaCreditosRoyaltiesRalsarex = 0");
                    db.Set<TAB_ConfiguradorGraos>().Add(new TAB_ConfiguradorGraos { URLConsumoBaixaCreditosRoyaltiesRalsarex = servico.Url, AccessTokenBaixaCreditosRoyaltiesRalsarex = "token", UsuarioBaixaCreditosRoyaltiesRalsarex = "armazem" });
                    var autorizacao = new TAB_AutorizacaoFaturamentoNew { CodEmpresas = 1, CodClientes = 1 };
                    db.Set<TAB_AutorizacaoFaturamentoNew>().Add(autorizacao);
                    db.SaveChanges();
                    // This item is marked for write-off but has no id, so the batch has nothing to
                    // query for it.
                    var semId = new TAB_AutorizacaoFaturamentoNewItens { CodAutorizacaoFaturamentoNew = autorizacao.Cod, Quantidade = 6000m, RegistrarBaixaCreditosRoyaltiesRalsarex = true,
                        StatusBaixaCreditosRoyaltiesRalsarex = (byte)Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Status.ParaBaixar };
                    // This item is approved and has the id AF-40, so the batch queries it.
                    var comId = new TAB_AutorizacaoFaturamentoNewItens { CodAutorizacaoFaturamentoNew = autorizacao.Cod, Quantidade = 12000m, RegistrarBaixaCreditosRoyaltiesRalsarex = true,
                        StatusBaixaCreditosRoyaltiesRalsarex = (byte)Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Status.Aprovado, IDBaixaCreditosRoyaltiesRalsarex = "AF-40" };
                    // This approved load is marked for write-off with status 0 and no id.
                    var romaneioSemId = new TAB_Romaneios { CodEmpresas = 1, CodClientes = 1, CodProdutos = 1, Numero = 601, Safra = 2026, DataEmissao = DateTime.Today, PesoLiquido = 6000,
                        Status = (byte)Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Romaneio.Entidades.TAB_Status_Romaneios.Aprovado, RegistrarBaixaCreditosRoyaltiesRalsarex = true, StatusBaixaCreditosRoyaltiesRalsarex = 0 };
                    // This approved load is marked for write-off and has the id RM-60.
                    var romaneioComId = new TAB_Romaneios { CodEmpresas = 1, CodClientes = 1, CodProdutos = 1, Numero = 602, Safra = 2026, DataEmissao = DateTime.Today, PesoLiquido = 12000,
                        Status = (byte)Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Romaneio.Entidades.TAB_Status_Romaneios.Aprovado, RegistrarBaixaCreditosRoyaltiesRalsarex = true, IDBaixaCreditosRoyaltiesRalsarex = "RM-60" };
                    db.Set<TAB_AutorizacaoFaturamentoNewItens>().AddRange(new[] { semId, comId });
                    db.Set<TAB_Romaneios>().AddRange(new[] { romaneioSemId, romaneioComId });
                    db.SaveChanges();
                    codItemSemId = semId.Cod;
                    codItemComId = comId.Cod;
                    codRomaneioSemId = romaneioSemId.Cod;
                    codRomaneioComId = romaneioComId.Cod;
                }

                using (var db = Abrir())
                    new VerificaStatusBaixaCreditosRoyaltiesRalsarexAutorizacaoFaturamento(db).Verificar();
                // A fresh StatusBaixa is passed by reference to the load batch.
                var statusBaixa = new Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades.StatusBaixa();
                using (var db = Abrir())
                    new VerificaStatusBaixaCreditosRoyaltiesRalsarexRomaneio(db).Verificar(0, ref statusBaixa);

                // Only these two ids reach the service.
                Assert.Contains(servico.Requisicoes, r => r.StartsWith("GET /status/AF-40"));
                Assert.Contains(servico.Requisicoes, r => r.StartsWith("GET /status/RM-60"));
                byte confirmado = (byte)Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Status.ConfirmadoRegistro;
                using (var db = Abrir())
                {
                    Assert.Equal(confirmado, db.TAB_AutorizacaoFaturamentoNewItens.Single(i => i.Cod == codItemComId).StatusBaixaCreditosRoyaltiesRalsarex);
                    // The item without an id keeps ParaBaixar.
                    Assert.Equal((byte)Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Status.ParaBaixar, db.TAB_AutorizacaoFaturamentoNewItens.Single(i => i.Cod == codItemSemId).StatusBaixaCreditosRoyaltiesRalsarex);
                    var romaneio = db.TAB_Romaneios.Single(r => r.Cod == codRomaneioComId);
                    Assert.Equal(confirmado, romaneio.StatusBaixaCreditosRoyaltiesRalsarex);
                    // The load with an id takes the quantity of 12000 from the status answer.
                    Assert.Equal(12000, romaneio.QuantidadeBaixaCreditosRoyaltiesRalsarex);
                    // The load without an id keeps status 0.
                    Assert.Equal((byte)0, db.TAB_Romaneios.Single(r => r.Cod == codRomaneioSemId).StatusBaixaCreditosRoyaltiesRalsarex);
                }
            }
        }

        [Fact]
        public void TalhaoDaAtividadeExigeOTalhaoEGravadoSaiPelaExclusao()
        {
            using (var db = Abrir())
            {
                // An activity without CodTalhoes is refused before it is saved.
                var erro = Assert.Throws<RegraDeNegocioException>(() => new GravarAtividadesTalhoes(db).Gravar(new MV_AtividadesTalhoes { CodAtividades = 4, Area = 10m }));
                Assert.Contains("Talhão não informado", erro.Message);
            }

            int cod;
            // With the plot given, the save goes through and returns the new row's Cod.
            using (var db = Abrir())
                cod = new GravarAtividadesTalhoes(db).Gravar(new MV_AtividadesTalhoes { CodAtividades = 4, CodTalhoes = 12, Area = 10.5m }).Cod;
            using (var db = Abrir())
            {
                // The area keeps its decimal 10.5 through the save.
                Assert.Equal(10.5m, db.agro_TAB_AtividadesTalhoes.Single(x => x.Cod == cod).Area);
                // Excluir takes a list of codes and deletes those rows.
                new ExcluirAtividadesTalhoes(db).Excluir(new List<int> { cod });
            }
            using (var db = Abrir())
                Assert.False(db.agro_TAB_AtividadesTalhoes.Any(x => x.Cod == cod));
        }

        [Fact]
        public void DespesaDoProcessoDeImportacaoGravadaEIdentificadorComDespesasNaoSaiDoCadastro()
        {
            var data = new DateTime(2026, 5, 20);
            int codDespesa, codIdentificador;
            using (var db = Abrir())
            {
                // This saves an expense of 1850.40 for process 3 and expense 8, returning its Cod.
                codDespesa = new GravarFinanceiroDespesas(db).Gravar(new MV_ComexProcessosFinanceiroDespesas { CodComexProcessos = 3, CodComexDespesas = 8, CodUsuarios = 1, Data = data, DataInclusao = data, Valor = 1850.40m, Observacoes = "Frete internacional" }).Cod;
                var identificador = new TAB_ComexDespesasIdentificadores();
                db.Set<TAB_ComexDespesasIdentificadores>().Add(identificador);
                db.SaveChanges();
                codIdentificador = identificador.Cod;
                // Linking expense 8 to the new identifier is what blocks the identifier's deletion
                // below.
                db.Set<TAB_ComexDespesasIdentificadoresDespesas>().Add(new TAB_ComexDespesasIdentificadoresDespesas { CodComexDespesas = 8, CodComexDespesasIdentificadores = codIdentificador });
                db.SaveChanges();
            }

            using (var db = Abrir())
            {
                var despesa = db.TAB_ComexProcessosFinanceiroDespesas.Single(x => x.Cod == codDespesa);
                Assert.Equal(data, despesa.Data);
                Assert.Equal("Frete internacional", despesa.Observacoes);
                // An identifier with a linked expense can't be deleted.
                var erro = Assert.Throws<RegraDeNegocioException>(() => new ExcluirDespesasIdentificadores(db).Excluir(codIdentificador, true));
                Assert.Contains("despesas vinculadas", erro.Message);
            }
        }

        [Fact]
        public void CertificadoDoResponsavelTecnicoRemovidoLevaSenhaEAssinatura()
        {
            int cod;
            using (var db = Abrir())
            {
                // A technical responsible is set up with a certificate, a password and signing
                // turned on.
                var tecnico = new agrotoxico_TAB_ART { CertificadoDigital = new byte[] { 1, 2, 3 }, SenhaCertificadoDigital = "1234", AssinarDigitalmenteQuandoEmiteReceita = true };
                db.agrotoxico_TAB_ART.Add(tecnico);
                db.SaveChanges();
                cod = tecnico.Cod;
            }

            // A new certificate is passed, yet with the true argument the certificate is removed.
            using (var db = Abrir())
                new GravarResponsavelTecnico(db).GravarCertificadoDigital(new MV_CertificadoDigital { CodResponsavelTecnico = cod, CertificadoDigital = new byte[] { 9 } }, true);

            using (var db = Abrir())
            {
                var tecnico = db.agrotoxico_TAB_ART.Single(x => x.Cod == cod);
                // Removing the certificate also sets its password to an empty string and turns
                // signing off.
                Assert.Null(tecnico.CertificadoDigital);
                Assert.Equal("", tecnico.SenhaCertificadoDigital);
                Assert.False(tecnico.AssinarDigitalmenteQuandoEmiteReceita);
            }
        }

        [Fact]
        public void TarefaSoSeConfirmaQuandoOTipoPermiteEAindaNaoConfirmada()
        {
            int codLivre, codConfirmada, codTipoSemConfirmacao;
            using (var db = Abrir())
            {
                // One task type allows confirmation and the other doesn't.
                var permite = new TAB_TarefasTipos { PermiteConfirmarTarefa = true };
                var naoPermite = new TAB_TarefasTipos { PermiteConfirmarTarefa = false };
                db.Set<TAB_TarefasTipos>().Add(permite);
                db.Set<TAB_TarefasTipos>().Add(naoPermite);
                db.SaveChanges();
                var hoje = DateTime.Today;
                var livre = new TAB_Tarefas { CodTarefasTipos = permite.Cod, CodAtividadesGrupos = 1, Data = hoje, Previsao = hoje };
                var confirmada = new TAB_Tarefas { CodTarefasTipos = permite.Cod, CodAtividadesGrupos = 1, Data = hoje, Previsao = hoje, CodStatusTarefa = TAB_Tarefas.StatusTarefa.Confirmada };
                // This task's type doesn't allow confirmation, and codTipoSemConfirmacao takes
                // this task's code.
                var semConfirmacao = new TAB_Tarefas { CodTarefasTipos = naoPermite.Cod, CodAtividadesGrupos = 1, Data = hoje, Previsao = hoje };
                db.Set<TAB_Tarefas>().Add(livre);
                db.Set<TAB_Tarefas>().Add(confirmada);
                db.Set<TAB_Tarefas>().Add(semConfirmacao);
                db.SaveChanges();
                codLivre = livre.Cod;
                codConfirmada = confirmada.Cod;
                codTipoSemConfirmacao = semConfirmacao.Cod;
            }

            using (var db = Abrir())
            {
                var pesquisa = new PesquisarTarefas(db);
                // Confirmation is offered only when the type allows it and the task is not yet
                // confirmed.
                Assert.True(pesquisa.ConsultarControleConfirmarcaoTarefa(codLivre));
                Assert.False(pesquisa.ConsultarControleConfirmarcaoTarefa(codConfirmada));
                Assert.False(pesquisa.ConsultarControleConfirmarcaoTarefa(codTipoSemConfirmacao));
            }
        }
    
        [Fact]
        public void CulturasDoReceituarioNaNuvemNaoSeImportamSemOPlano()
        {
            using (var db = Abrir())
            {
                // A single default configuration row, with no plan turned on, is left for the
                // import to read.
                db.Database.ExecuteSqlCommand("DELETE FROM TAB_ConfiguradorGeral");
                db.Set<TAB_ConfiguradorGeral>().Add(new TAB_ConfiguradorGeral());
                db.SaveChanges();
            }

            using (var db = Abrir())
            {
                // The import stops with the plan message and adds no culture.
                var erro = Assert.Throws<RegraDeNegocioException>(() => new Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicosPortal.Culturas().Importar(db, false));
                Assert.Contains("Plano não contratado", erro.Message);
                Assert.False(db.TAB_Culturas.Any());
            }
        }

        [Fact]
        public void LocalidadeDaIntegracaoEstadualPedeOCPFOuCNPJ()
        {
            using (var db = Abrir())
            {
                // A document made of a single space counts as no CPF or CNPJ for the SISDEV
                // integration type.
                var erro = Assert.Throws<RegraDeNegocioException>(() => new IntegrarLocalidades(db, Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados.TipoIntegracao.SISDEV).RetornaLocalidades(" "));
                Assert.Contains("CPF ou CNPJ", erro.Message);
            }
        }
    }
}
