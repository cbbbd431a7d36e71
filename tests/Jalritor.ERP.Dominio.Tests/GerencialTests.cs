/*
 * Runs management rules and reports against a real SQL Server database, reached through the class
 * fixture's connection. The constructor makes sure the ERP database exists and creates each needed
 * table from the entity model's own script, so every test in the class shares one database. Each
 * test seeds its rows through one context and gets back fresh identity codes, then reads through a
 * new context with the session user (and at times the active user) set. Reports are rendered to
 * bytes and checked as text. Because rows outlive a test, shared rows are added only when missing,
 * and assertions filter on the codes each test created.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores;
using Jalritor.ERP.Dominio.Relatorios.AuxiliarCompras.Entidades;
using Jalritor.ERP.Dominio.Relatorios.Comex.AcompanhamentoProcessos;
using Jalritor.ERP.Dominio.Relatorios.Comex.Chegadas;
using Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendedores;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao.Entidades;
using ExpedicaoRelatorio = Jalritor.ERP.Dominio.Relatorios.Expedicao.Expedicao;
using FiltrosExpedicaoPedidosItens = Jalritor.ERP.Dominio.Relatorios.Expedicao.FiltrosExpedicaoPedidosItens;
using Jalritor.ERP.Dominio.Relatorios.CRM.Projetos;
using Projetos = Jalritor.ERP.Dominio.Relatorios.CRM.Projetos.Projetos;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The management area's rules and reports (CRM projects, comex, expedition, salespeople),
    /// built from their filters on the context over the SQL Server stand-in.
    /// </summary>
    public class GerencialTests : IClassFixture<SqlServerStub>
    {
        /// <summary>
        /// The fixture is shared by every test in the class. ConnectionString() with no name
        /// reaches master, and ConnectionString("ERP") reaches the test database.
        /// </summary>
        private readonly SqlServerStub _servidor;

        public GerencialTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                // xUnit builds a new instance of this class for each test. The IF NOT EXISTS guard
                // lets the second and later constructions go through without failing on a database
                // that already exists.
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            // Only the tables listed here are created. Any seeding, query or report that touches a
            // table missing from this list fails in SQL.
            using (var db = Abrir())
                CriarTabelas(db, "crm.TAB_Projetos", "crm.TAB_ProjetosEtapas", "crm.TAB_ProjetosMembros", "crm.TAB_ProjetosNoticias", "crm.TAB_ProjetosRecursos",
                    "crm.TAB_ProjetosRequisitos", "crm.TAB_Atividades", "crm.TAB_AtividadesTipos", "dbo.TAB_Contatos", "dbo.TAB_Clientes", "dbo.TAB_Tarefas",
                    "dbo.TAB_TarefasTempos", "dbo.TAB_ComexProcessos", "dbo.TAB_ComexProcessosProdutos", "dbo.TAB_Produtos", "dbo.TAB_ProdutosEstoque",
                    "dbo.TAB_ConfiguradorGeral", "dbo.TAB_UsuariosEmpresas", "dbo.TAB_ComexProcessosStatus", "dbo.TAB_ComexProcessosContainer",
                    "dbo.TAB_ComexPortos", "dbo.V_Notas", "dbo.TAB_FinanceiroTitulos", "dbo.TAB_ContabilidadePlanoContas",
                    "dbo.TAB_FinanceiroBancosCaixa", "dbo.TAB_FinanceiroBancosCaixaCentrosCusto", "dbo.TAB_Funcionarios", "dbo.TAB_ClientesFuncionarios",
                    "dbo.TAB_UsuariosPermissoes", "dbo.TAB_UsuariosFuncionarios", "dbo.TAB_UsuariosGruposUsuarios", "dbo.TAB_UsuariosNaturezaOperacao",
                    "dbo.TAB_Pedidos", "dbo.TAB_PedidosItens", "dbo.TAB_ProdutosMarcas", "dbo.TAB_ProdutosGrupos", "dbo.TAB_Expedicao", "dbo.TAB_ExpedicaoItens",
                    "dbo.TAB_ExpedicaoStatus", "dbo.TAB_PedidosStatusLogistica", "dbo.TAB_Empresas");
        }

        /// <summary>
        /// Each call returns a new context. Seeding and reading use separate ones, so the reads
        /// come from the database and not from entities the seeding context still tracks.
        /// </summary>
        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        /// <summary>
        /// Creates the tables (schema.table) as the model describes them, leaving out the keys
        /// between tables.
        /// </summary>
        private static void CriarTabelas(DataBaseEntities db, params string[] tabelas)
        {
            // The model's script holds the create table statements apart from the statements that
            // add keys between tables. Picking out only the create table statements is what leaves
            // those keys out.
            string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
            foreach (string tabela in tabelas)
            {
                // Each entry must be schema.table. For example, "crm.TAB_Projetos" is matched
                // against "create table [crm].[TAB_Projetos] (".
                var partes = tabela.Split('.');
                // The lazy [\s\S]*? stops at the first ");", so the match ends with this table's
                // own statement and not a later one.
                var criar = Regex.Match(script, @"create table \[" + partes[0] + @"\]\.\[" + partes[1] + @"\] \([\s\S]*?\);", RegexOptions.IgnoreCase);
                // Fails with the table name as message when the model's script has no such table.
                Assert.True(criar.Success, tabela);
                // The semicolon is trimmed so the CREATE runs as the body of the IF OBJECT_ID
                // guard. The guard skips tables that an earlier test already created.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL " + criar.Value.TrimEnd(';'));
            }
        }

        /// <summary>
        /// A project of 10 planned hours with one stage of 120 minutes: its activities' used
        /// minutes come from their tasks' time entries, and the billed ones follow the activity
        /// type (a type that counts nothing bills nothing); activities without a stage fall under
        /// "SEM ETAPA" with the minutes the stages leave.
        /// </summary>
        private int CriarProjeto()
        {
            using (var db = Abrir())
            {
                var cliente = new TAB_Clientes { Descricao = "COOPERATIVA VALE" };
                var gerente = new TAB_Contatos { Descricao = "MARINA GERENTE" };
                var analista = new TAB_Contatos { Descricao = "PAULO ANALISTA" };
                db.Set<TAB_Clientes>().Add(cliente);
                db.Set<TAB_Contatos>().AddRange(new[] { gerente, analista });
                // Activities of this type record time but bill none of it.
                var semCobranca = new crm_TAB_AtividadesTipos { CodAtividadesGrupos = 1, TipoContabilizacaoHorasProjeto = TipoContabilizacaoHorasProjeto.NaoContabilizar };
                db.crm_TAB_AtividadesTipos.Add(semCobranca);
                // Saved first so that cliente.Cod and gerente.Cod hold their generated codes
                // before the project refers to them.
                db.SaveChanges();

                // 10 planned hours are 600 minutes, and the single stage plans 120 of them.
                var projeto = new crm_TAB_Projetos { CodClientes = cliente.Cod, CodAtividadesGrupos = 1, CodProjetosTipos = 1, CodProjetosStatus = 1, CodUsuariosResponsavel = gerente.Cod,
                    Descricao = "IMPLANTACAO ERP", HorasPrevista = 10, DataCriacao = new DateTime(2026, 1, 5) };
                db.crm_TAB_Projetos.Add(projeto);
                db.SaveChanges();
                var etapa = new crm_TAB_ProjetosEtapas { CodProjetos = projeto.Cod, Nivel = "1", Descricao = "LEVANTAMENTO", DataPrevisao = new DateTime(2026, 2, 1), MinutosPrevistos = 120 };
                db.crm_TAB_ProjetosEtapas.Add(etapa);
                db.SaveChanges();

                // A local function that shares db and projeto. Each call saves an activity, then
                // one task for it, then one time entry per minutes value. It saves between steps
                // so each child gets its parent's generated code.
                void Atividade(string titulo, int? codEtapa, int? codTipo, params int[] tempos)
                {
                    var atividade = new crm_TAB_Atividades { CodProjetos = projeto.Cod, CodAtividadesGrupos = 1, CodProjetosEtapas = codEtapa, CodAtividadesTipos = codTipo,
                        Titulo = titulo, Descricao = "texto de " + titulo, CodUsuariosResponsavel = analista.Cod, DataPrevisao = new DateTime(2026, 1, 20) };
                    db.crm_TAB_Atividades.Add(atividade);
                    db.SaveChanges();
                    var tarefa = new TAB_Tarefas { CodTarefasTipos = 1, CodAtividades = atividade.Cod, CodAtividadesGrupos = 1, Data = new DateTime(2026, 1, 12), Previsao = new DateTime(2026, 1, 20) };
                    db.Set<TAB_Tarefas>().Add(tarefa);
                    db.SaveChanges();
                    // Every entry has the same 08:00 to 09:00 span, but each carries its own
                    // Tempo. The sums the tests expect come from Tempo, not from the span.
                    foreach (var tempo in tempos)
                        db.Set<TAB_TarefasTempos>().Add(new TAB_TarefasTempos { CodTarefas = tarefa.Cod, DataInicio = new DateTime(2026, 1, 12), HoraInicio = "08:00", HoraFim = "09:00", Tempo = tempo });
                    db.SaveChanges();
                }

                // A stage activity with no type: 90 + 30 = 120 minutes, both used and billed.
                Atividade("ENTREVISTAS", etapa.Cod, null, 90, 30);
                // A stage activity of the non-billing type: 60 minutes used and none billed. The
                // stage therefore uses 180 and bills 120.
                Atividade("REUNIAO INTERNA", etapa.Cod, semCobranca.cod, 60);
                // No stage and no type, so its 45 minutes land under "SEM ETAPA".
                Atividade("AJUSTE AVULSO", null, null, 45);
                return projeto.Cod;
            }
        }

        [Fact]
        public void EtapasDoProjetoSomamOsTemposDasTarefasPelaContabilizacaoDoTipo()
        {
            int codProjeto = CriarProjeto();
            MV_ProjetosEtapas etapas;
            using (var db = Abrir())
                new ConsultarProjetosEtapas(db).CarregarEtapasProjeto(codProjeto, out etapas, true, true);

            var levantamento = etapas.Etapas.Single(e => e.Descricao == "LEVANTAMENTO");
            // 90 + 30 + 60 = 180 minutes used. Only 120 are billed because the meeting's 60 are
            // not counted.
            Assert.Equal(180, levantamento.HorasUtilizadasInt);
            Assert.Equal(120m, levantamento.HorasCobradasInt);

            // 600 planned minutes less the stage's 120; the activity without a stage falls here.
            var semEtapa = etapas.Etapas.Single(e => e.Cod == 0);
            Assert.Equal("SEM ETAPA", semEtapa.Descricao);
            Assert.Equal(480, semEtapa.MinutosPrevistos);
            Assert.Equal(45, semEtapa.HorasUtilizadasInt);

            var entrevistas = etapas.Atividades.Single(a => a.Titulo == "ENTREVISTAS");
            Assert.Equal("PAULO ANALISTA", entrevistas.Responsavel);
            // Each time entry is appended to the description as date, hour span and its Tempo in
            // hh:mm. The first entry's 90 minutes show as 01:30.
            Assert.StartsWith("texto de ENTREVISTAS<br/>12/01/2026 08:00 - 09:00 (01:30)", entrevistas.Descricao);
        }

        [Fact]
        public void ImpressaoDoProjetoListaEtapasEAtividadesDeCadaEtapa()
        {
            int codProjeto = CriarProjeto();
            string relatorio;
            using (var db = Abrir())
            {
                // The report takes the user and company from SessionUser, so it is set before
                // generating.
                db.SessionUser = new SessionUser { Cod = 1, CodEmpresa = 1 };
                // The bytes are decoded as ISO-8859-1 to check the text. Analytic analysis lists
                // each stage's activities under it.
                relatorio = Encoding.GetEncoding("ISO-8859-1").GetString(new Projetos(null, db).GerarBytes(new FiltrosProjetos { CodProjetos = codProjeto, Analise = TipoAnalise.Analitica }));
            }

            Assert.Contains("IMPLANTACAO ERP | COOPERATIVA VALE | MARINA GERENTE", relatorio);
            // The stage row shows 02:00 billed of 02:00 planned, with 03:00 (180 minutes) used.
            Assert.Contains("1 | LEVANTAMENTO | 02:00 / 02:00 | 03:00", relatorio);
            // The first stage row carries the project's totals: 165 minutes billed of the 600
            // planned, 225 used.
            Assert.Contains("02:45 / 10:00 | 03:45", relatorio);
            Assert.Contains("REUNIAO INTERNA | texto de REUNIAO INTERNA", relatorio);
            // The activity without a stage is printed as well.
            Assert.Contains("AJUSTE AVULSO", relatorio);
        }

        [Fact]
        public void ImpressaoDeProjetoInexistenteAvisa()
        {
            using (var db = Abrir())
            {
                db.SessionUser = new SessionUser { Cod = 1, CodEmpresa = 1 };
                // 999999 is a code that no project seeded by these tests reaches, so nothing is
                // found and the report throws.
                var erro = Assert.Throws<Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException>(() => new Projetos(null, db).GerarBytes(new FiltrosProjetos { CodProjetos = 999999 }));
                Assert.Equal("Projeto não encontrado para gerar a impressão.", erro.Message);
            }
        }
    
        /// <summary>
        /// The calendar prints only through the page (Gerar); its viewer renders here without one.
        /// </summary>
        private static byte[] RenderizarChegadas(Chegadas chegadas)
        {
            // GerarRelatorio is non-public and instance-level, so it has to be fetched by
            // reflection. It returns the viewer that renders the bytes.
            var gerar = typeof(Chegadas).GetMethod("GerarRelatorio", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance);
            return ((Jalritor.ERP.Dominio.Relatorios.Impressao.ReportViewer)gerar.Invoke(chegadas, null)).GerarBytes();
        }

        /// <summary>
        /// Two processes bring the product on two dates and a third has no arrival date yet: the
        /// calendar lists a line per date with the product's stock, and the dates as its columns;
        /// the screen also shows the undated arrival, the printout leaves it out.
        /// </summary>
        [Fact]
        public void CalendarioDeChegadasSomaOsProcessosPorProdutoEData()
        {
            int codProduto;
            using (var db = Abrir())
            {
                // Tests share this database, so the configurator row is added only when none
                // exists.
                if (!db.Set<TAB_ConfiguradorGeral>().Any())
                    db.Set<TAB_ConfiguradorGeral>().Add(new TAB_ConfiguradorGeral { FormulaEstoqueDisponivel = "+L1" });
                var produto = new TAB_Produtos { Descricao = "UREIA GRANULADA", GrupoSimilaridade = "NITROGENADOS" };
                db.Set<TAB_Produtos>().Add(produto);
                db.SaveChanges();
                codProduto = produto.Cod;
                // A single stock row of 300, which every arrival line of the product repeats.
                db.Set<TAB_ProdutosEstoque>().Add(new TAB_ProdutosEstoque { CodEmpresas = 1, CodClientes = 0, CodProdutos = produto.Cod, TipoEstoque = 1, Lote = "", NumeroSerie = "", LocalEstoque = "", EstoqueAtual = 300m });
                // Four arrivals: two on one day (100 and 50), one on a later date (80) and one
                // with no date (70). Each gets a process of its own.
                foreach (var chegada in new[] { (new DateTime(2026, 5, 10) as DateTime?, 100m), (new DateTime(2026, 5, 10), 50m), (new DateTime(2026, 6, 2), 80m), ((DateTime?)null, 70m) })
                {
                    var processo = new TAB_ComexProcessos { CodEmpresas = 1, DataChegada = chegada.Item1 };
                    db.Set<TAB_ComexProcessos>().Add(processo);
                    // Saving each process gives it a code before its product line refers to it.
                    db.SaveChanges();
                    db.Set<TAB_ComexProcessosProdutos>().Add(new TAB_ComexProcessosProdutos { CodComexProcessos = processo.Cod, CodProdutos = produto.Cod, Quantidade = chegada.Item2 });
                }
                db.SaveChanges();
            }

            using (var db = Abrir())
            {
                db.SessionUser = new SessionUser { Cod = 1, CodEmpresa = 1 };
                // "NITROGEN" is only the start of the product's group "NITROGENADOS", yet the
                // product is expected to match.
                var filtros = new FiltrosChegadas { CodEmpresas = new List<int> { 1 }, GrupoSimilaridade = "NITROGEN" };
                var tela = new Chegadas(null, filtros, db).GerarDadosVisualizarEmTela();

                // Filtered on this product's code because products from other tests may share the
                // database.
                var linhas = tela.MV_ChegadasProdutosRelatorio.Where(x => x.Cod == codProduto).ToList();
                // Lines come in date order, with the undated arrival first as DateTime.MinValue.
                // The two arrivals on the same day merge into one line.
                Assert.Equal(new[] { DateTime.MinValue, new DateTime(2026, 5, 10), new DateTime(2026, 6, 2) }, linhas.Select(x => x.DataChegada));
                // 100 + 50 = 150 on the shared date, then 80 alone.
                Assert.Equal(new[] { 70m, 150m, 80m }, linhas.Select(x => x.Quantidade));
                Assert.All(linhas, x => Assert.Equal(300m, x.Estoque));
                // The date columns list only real dates, so the undated arrival adds no column.
                Assert.Equal(new[] { new DateTime(2026, 5, 10), new DateTime(2026, 6, 2) }, tela.MV_DatasChegadas.Select(x => x.DataChegada));

                // The printout leaves the undated arrival out.
                filtros.DataFinal = new DateTime(2026, 5, 31);
                // WORD mode renders markup, so printed quantities are looked for as ">value".
                filtros.ModoImpressao = Jalritor.Util.ModoImpressao.WORD;
                var relatorio = Encoding.UTF8.GetString(RenderizarChegadas(new Chegadas(null, filtros, db)));
                Assert.Contains("UREIA GRANULADA", relatorio);
                // 70 has no date, and 80 falls after the final date of the printout.
                Assert.DoesNotContain(">70", relatorio);
                Assert.DoesNotContain(">80", relatorio);
            }
        }
    
        /// <summary>
        /// The follow-up lists the importer's processes by ETA with their registration deadline
        /// (ETA plus free time) and the days left to it; "days to register" keeps only the
        /// unregistered processes due within them.
        /// </summary>
        [Fact]
        public void AcompanhamentoDeProcessosMostraOPrazoDeRegistroEFiltraPelosDias()
        {
            // Every date is set relative to today, so the days-left count in the assertions stays
            // fixed.
            DateTime hoje = DateTime.Today;
            int codImportador;
            using (var db = Abrir())
            {
                var importador = new TAB_Clientes { Descricao = "IMPORTADORA SUL" };
                var exportador = new TAB_Clientes { Descricao = "SHANGHAI TRADING" };
                db.Set<TAB_Clientes>().AddRange(new[] { importador, exportador });
                var status = new TAB_ComexProcessosStatus { Descricao = "EM TRANSITO" };
                db.Set<TAB_ComexProcessosStatus>().Add(status);
                db.SaveChanges();
                codImportador = importador.Cod;

                // Arrives in 5 days with 7 free days, so its registration deadline is 12 days
                // away, and it has no registration yet.
                var aVencer = new TAB_ComexProcessos { CodEmpresas = 1, CodImportador = importador.Cod, CodExportador = exportador.Cod, CodComexProcessosStatus = status.Cod,
                    Numero = "IMP-001", NumeroOrigem = "PO-77", NumeroBL = "BL-9", DataChegada = hoje.AddDays(5), FreeTime = 7 };
                // Has a DI registration date, so the days-to-register filter leaves it out.
                var registrado = new TAB_ComexProcessos { CodEmpresas = 1, CodImportador = importador.Cod, CodExportador = exportador.Cod, CodComexProcessosStatus = status.Cod,
                    Numero = "IMP-002", DataChegada = hoje.AddDays(1), DataRegistroDI = hoje };
                // Deadline 40 + 10 = 50 days away, beyond a 15-day filter.
                var distante = new TAB_ComexProcessos { CodEmpresas = 1, CodImportador = importador.Cod, CodExportador = exportador.Cod, CodComexProcessosStatus = status.Cod,
                    Numero = "IMP-003", DataChegada = hoje.AddDays(40), FreeTime = 10 };
                db.Set<TAB_ComexProcessos>().AddRange(new[] { aVencer, registrado, distante });
                db.SaveChanges();
                // Two product lines on IMP-001 whose weights add up to 1,500.
                db.Set<TAB_ComexProcessosProdutos>().Add(new TAB_ComexProcessosProdutos { CodComexProcessos = aVencer.Cod, CodProdutos = 1, Quantidade = 10m, Peso = 1000m });
                db.Set<TAB_ComexProcessosProdutos>().Add(new TAB_ComexProcessosProdutos { CodComexProcessos = aVencer.Cod, CodProdutos = 2, Quantidade = 5m, Peso = 500m });
                db.SaveChanges();
            }

            // Builds the importer's filters with empty status lists. WORD mode makes the output
            // text in <td> cells, and diasRegistro 0 asks for every process.
            FiltrosAcompanhamentoProcessos Filtros(int diasRegistro) => new FiltrosAcompanhamentoProcessos { CodStatusProcessos = new List<int>(), StatusProcessos = new List<string>(),
                CodImportador = codImportador, Importador = "IMPORTADORA SUL", DiasRegistro = diasRegistro, ModoImpressao = Jalritor.Util.ModoImpressao.WORD };

            using (var db = Abrir())
            {
                db.SessionUser = new SessionUser { Cod = 1, CodEmpresa = 1 };
                string todos = Encoding.UTF8.GetString(new AcompanhamentoProcessos(null, db).GerarBytes(Filtros(0)));
                // Ordered by ETA: IMP-002 at 1 day, IMP-001 at 5 days, IMP-003 at 40 days.
                Assert.True(todos.IndexOf("IMP-002") < todos.IndexOf("IMP-001") && todos.IndexOf("IMP-001") < todos.IndexOf("IMP-003"));
                // Deadline 12 days ahead, 12 days left; no DI date nor clearance yet.
                Assert.Contains("<td>" + hoje.AddDays(12).ToString("dd/MM/yyyy") + "</td><td>BL-9</td><td></td><td></td><td>12</td>", todos);

                // With 15 days, only IMP-001, due in 12 days and unregistered, remains.
                string aRegistrar = Encoding.UTF8.GetString(new AcompanhamentoProcessos(null, db).GerarBytes(Filtros(15)));
                Assert.Contains("IMP-001", aRegistrar);
                Assert.DoesNotContain("IMP-002", aRegistrar);
                Assert.DoesNotContain("IMP-003", aRegistrar);
                // Net weight: the products' 1,000 and 500.
                Assert.Matches("<td>1500([.,]0+)?</td>", aRegistrar);

                var filtroVazio = Filtros(0);
                // No process has this exporter, so the report has nothing to print and throws.
                filtroVazio.CodExportador = 999999;
                Assert.Throws<Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException>(() => new AcompanhamentoProcessos(null, db).GerarBytes(filtroVazio));
            }
        }
    
        /// <summary>
        /// Two salespeople, one under a manager, and a sale without salesperson: each line nets
        /// sales and returns at the chosen cost, weighs the average term by value, counts the
        /// invoices and clients served against the portfolio, the open and overdue receivables,
        /// and the expenses of titles and of the cash allocated to the salesperson's cost centre.
        /// A user who sees only the employees enabled for them gets only those lines; choosing a
        /// manager leaves only that manager's salespeople.
        /// </summary>
        [Fact]
        public void PainelDeVendedoresTotalizaVendasTitulosEDespesasPorVendedor()
        {
            DateTime hoje = DateTime.Today;
            int codAna, codBruno, codGerente;
            using (var db = Abrir())
            {
                // The manager is saved first so that Ana can refer to its code.
                var gerente = new TAB_Funcionarios { Descricao = "GERALDO GERENTE" };
                db.Set<TAB_Funcionarios>().Add(gerente);
                db.SaveChanges();
                // Cost centre 10 ties Ana to the cash outflow allocated to that centre.
                var ana = new TAB_Funcionarios { Descricao = "ANA VENDAS", CodFuncionarios = gerente.Cod, CodCentrosCusto = 10 };
                var bruno = new TAB_Funcionarios { Descricao = "BRUNO VENDAS" };
                db.Set<TAB_Funcionarios>().AddRange(new[] { ana, bruno });
                db.SaveChanges();
                codAna = ana.Cod; codBruno = bruno.Cod; codGerente = gerente.Cod;

                // Adds one invoice row. A return puts its value and cost in the return columns and
                // zeroes the sale columns.
                void Nota(int codNota, int? vendedor, int cliente, decimal valor, decimal custo, bool devolucao = false)
                {
                    db.Set<V_Notas>().Add(new V_Notas { CodNotas = codNota, CodNotasItens = codNota, CodEmpresas = 1, DataEmissao = hoje, CodClientes = cliente, CodVendedor = vendedor,
                        Tipo = devolucao ? false : true, VendaMercadorias = !devolucao, DevolucaoNotaOrigem = devolucao, CodNaturezaOperacao = 1,
                        Valor = devolucao ? 0 : valor, ValorDevolucao = devolucao ? valor : 0, CustoMedio = devolucao ? 0 : custo, CustoMedioDevolucao = devolucao ? custo : 0 });
                }
                // For Ana, net sales are 1000 + 500 - 200 = 1300 and cost is 600 + 300 - 120 =
                // 780, with clients 100 and 101 served.
                Nota(9001, ana.Cod, 100, 1000m, 600m);
                Nota(9002, ana.Cod, 101, 500m, 300m);
                Nota(9003, ana.Cod, 100, 200m, 120m, true);
                // Bruno's single sale of 800.
                Nota(9004, bruno.Cod, 102, 800m, 500m);
                // A sale with no salesperson, which comes out on the line with code 0.
                Nota(9005, null, 103, 100m, 50m);
                // A view of the invoices' terms, keyed by the invoice: a plain table here.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('dbo.V_NotasPrazoMedio') IS NULL CREATE TABLE dbo.V_NotasPrazoMedio (Cod int NOT NULL PRIMARY KEY, CodClientes int NOT NULL, Valor decimal(18,2) NULL, PrazoMedio decimal(18,2) NULL, PrazoMedioPagamento decimal(18,2) NULL)");
                // Only Ana's two sales have terms, weighted by value: (1000 × 30 + 500 × 60) /
                // 1500 = 40.
                db.Database.ExecuteSqlCommand("INSERT INTO dbo.V_NotasPrazoMedio (Cod, CodClientes, Valor, PrazoMedio) VALUES (9001, 100, 1000, 30), (9002, 101, 500, 60)");

                // The account used by both the payable title and the cash outflow, so both count
                // as Ana's expenses.
                var despesaVendas = new TAB_ContabilidadePlanoContas { TipoDespesa = 5 };
                db.Set<TAB_ContabilidadePlanoContas>().Add(despesaVendas);
                db.SaveChanges();
                // Ana's receivables: 400 with 100 paid, overdue since yesterday (300 overdue); 200
                // due in 10 days; 900 fully paid. Open totals 300 + 200 = 500. The payable of 50
                // is an expense.
                db.Set<TAB_FinanceiroTitulos>().AddRange(new[]
                {
                    new TAB_FinanceiroTitulos { Tipo = "R", CodEmpresas = 1, CodVendedores = ana.Cod, Valor = 400m, ValorPago = 100m, DataEmissao = hoje.AddDays(-40), DataVencimento = hoje.AddDays(-1) },
                    new TAB_FinanceiroTitulos { Tipo = "R", CodEmpresas = 1, CodVendedores = ana.Cod, Valor = 200m, DataEmissao = hoje.AddDays(-40), DataVencimento = hoje.AddDays(10) },
                    new TAB_FinanceiroTitulos { Tipo = "R", CodEmpresas = 1, CodVendedores = ana.Cod, Valor = 900m, ValorPago = 900m, DataEmissao = hoje.AddDays(-40), DataVencimento = hoje.AddDays(-5), DataPagamento = hoje.AddDays(-5) },
                    new TAB_FinanceiroTitulos { Tipo = "P", CodEmpresas = 1, CodVendedores = ana.Cod, Valor = 50m, DataEmissao = hoje, DataVencimento = hoje.AddDays(30), CodPlanoContas = despesaVendas.Cod }
                });
                // A cash outflow of 80 allocated to centre 10, which brings Ana's expenses to 50 +
                // 80 = 130.
                var saida = new TAB_FinanceiroBancosCaixa { CodEmpresas = 1, Data = hoje, Tipo = false, Valor = 80m, CodPlanoContas = despesaVendas.Cod };
                db.Set<TAB_FinanceiroBancosCaixa>().Add(saida);
                db.SaveChanges();
                db.Set<TAB_FinanceiroBancosCaixaCentrosCusto>().Add(new TAB_FinanceiroBancosCaixaCentrosCusto { CodFinanceiroBancosCaixa = saida.Cod, CodCentrosCusto = 10, Valor = 80m });

                // Two active clients for Ana and one for Bruno, so Ana's portfolio is 2.
                foreach (var vendedor in new[] { ana.Cod, ana.Cod, bruno.Cod })
                    db.Set<TAB_Clientes>().Add(new TAB_Clientes { Descricao = "CLIENTE", Ativo = true, Cliente = true, TipoPessoa = false, CodVendedores = vendedor });
                // User 71 sees every employee's records. User 72 sees only the employees enabled
                // for it.
                db.Set<TAB_UsuariosPermissoes>().Add(new TAB_UsuariosPermissoes { CodUsuarios = 71, PermiteVisualizarRegistrosFuncionarios = PermiteVisualizarRegistrosFuncionarios.DeTodosFuncionarios });
                db.Set<TAB_UsuariosPermissoes>().Add(new TAB_UsuariosPermissoes { CodUsuarios = 72, PermiteVisualizarRegistrosFuncionarios = PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados });
                db.SaveChanges();
            }

            // Each call uses a new context with the active user and session user set, today as the
            // whole period, and the managers given, if any.
            List<MV_ConsultaVendedores> Painel(int codUsuario, int codFuncionario, params int[] gerentes)
            {
                using (var db = Abrir())
                {
                    db.UsuarioAtivo = new TAB_Usuarios { Cod = codUsuario, CodEmpresas = 1, CodFuncionarios = codFuncionario };
                    db.SessionUser = new SessionUser { Cod = codUsuario, CodEmpresa = 1 };
                    return new Vendedores(null, db).RetornaDadosTela(new FiltrosVendedores { CodEmpresas = new List<int> { 1 }, DataInicial = hoje, DataFinal = hoje,
                        CodGerentes = gerentes.ToList() });
                }
            }

            var todos = Painel(71, 0);
            var linhaAna = todos.Single(x => x.CodVendedores == codAna);
            Assert.Equal("GERALDO GERENTE", linhaAna.Gerente);
            Assert.Equal(1300m, linhaAna.ValorVendasLiquidas);
            Assert.Equal(780m, linhaAna.Custo);
            Assert.Equal(40m, linhaAna.PrazoMedio);
            Assert.Equal(2, linhaAna.QuantidadeNotas);
            Assert.Equal(2, linhaAna.ClientesAtendidos);
            Assert.Equal(2, linhaAna.ClientesCarteira);
            Assert.Equal(500m, linhaAna.TitulosAberto);
            Assert.Equal(300m, linhaAna.TitulosVencidos);
            Assert.Equal(130m, linhaAna.Despesas);
            // 1300 - 780 - 130 = 390.
            Assert.Equal(390m, linhaAna.Resultado);
            Assert.Equal(100m, todos.Single(x => x.CodVendedores == 0).ValorVendas);

            // User 72, linked to Bruno, gets only Bruno's line.
            Assert.Equal(new[] { codBruno }, Painel(72, codBruno).Select(x => x.CodVendedores));
            // Choosing Ana's manager leaves only Ana.
            Assert.Equal(new[] { codAna }, Painel(71, 0, codGerente).Select(x => x.CodVendedores));
        }

        /// <summary>
        /// A field permission asked for without a user code is the logged-in user's.
        /// </summary>
        [Fact]
        public void PermissaoDoCampoSemUsuarioEDoUsuarioLogado()
        {
            using (var db = Abrir())
            {
                // User 73 is used only by this test, so its permission row is the only one it has.
                db.Set<TAB_UsuariosPermissoes>().Add(new TAB_UsuariosPermissoes { CodUsuarios = 73, BloquearAlteracaoTitulos = true });
                db.SaveChanges();
            }

            using (var db = Abrir())
            {
                db.SessionUser = new SessionUser { Cod = 73, CodEmpresa = 1 };
                // No user code is passed, so the permission is read for session user 73.
                Assert.Equal(true, new Permissao(db).CarregaPermissaoCampo("BloquearAlteracaoTitulos", "B"));
            }
        }
    
        /// <summary>
        /// A goal's grouping value selector: a salesperson grouping shows the plain selector with
        /// the employees (inactive ones only when filtering stored goals), a month grouping the
        /// period labels the indicator's query writes, a client grouping the web service selector.
        /// </summary>
        [Fact]
        public void SeletorDoValorDoAgrupamentoSegueOAgrupamentoDoIndicador()
        {
            using (var db = Abrir())
            {
                db.Set<TAB_Funcionarios>().Add(new TAB_Funcionarios { Descricao = "ZULEIDE ATIVA", Ativo = true });
                db.Set<TAB_Funcionarios>().Add(new TAB_Funcionarios { Descricao = "ZENON INATIVO", Ativo = false });
                db.SaveChanges();

                // The four controls are passed by ref, and each call sets which one of them is
                // visible.
                var webService = new Telerik.Web.UI.RadComboBox();
                var combo = new Telerik.Web.UI.RadComboBox();
                var arvore = new Telerik.Web.UI.RadComboBox();
                var lista = new System.Web.UI.WebControls.DropDownList();
                var componentes = new Componentes(db);

                // Salesperson grouping fills the plain combo with employees, and with the last
                // flag true the inactive one is left out.
                componentes.MontaComboBoxValorAgrupamentoSequencia(ref webService, ref combo, ref arvore, ref lista, FonteDados.NotasValor, (int)AgrupamentoIndicadorNotas.Vendedor, true, true);
                Assert.True(combo.Visible);
                Assert.False(webService.Visible || arvore.Visible || lista.Visible);
                Assert.Contains(combo.Items, i => i.Text == "ZULEIDE ATIVA");
                Assert.DoesNotContain(combo.Items, i => i.Text == "ZENON INATIVO");

                // With the last flag false, the inactive employee is listed too.
                componentes.MontaComboBoxValorAgrupamentoSequencia(ref webService, ref combo, ref arvore, ref lista, FonteDados.NotasValor, (int)AgrupamentoIndicadorNotas.Vendedor, true, false);
                Assert.Contains(combo.Items, i => i.Text == "ZENON INATIVO");

                componentes.MontaComboBoxValorAgrupamentoSequencia(ref webService, ref combo, ref arvore, ref lista, FonteDados.PedidosValor, (int)AgrupamentoIndicadorPedidos.DataEmissaoMes, true, true);
                Assert.True(lista.Visible);
                Assert.False(combo.Visible);
                // Month grouping fills the drop-down list with MM/yyyy labels of the current year,
                // March among them.
                Assert.NotNull(lista.Items.FindByValue("03/" + DateTime.Today.Year));

                componentes.MontaComboBoxValorAgrupamentoSequencia(ref webService, ref combo, ref arvore, ref lista, FonteDados.NotasQuantidade, (int)AgrupamentoIndicadorNotas.Cliente, true, true);
                Assert.True(webService.Visible);
                // Client grouping loads its items on demand through the RetornaClientes web
                // method.
                Assert.Equal("RetornaClientes", webService.WebServiceSettings.Method);
            }
        }
    
        /// <summary>
        /// Two orders of one product, the first partly delivered, and an expedition taking part of
        /// the first and all of the second: the orders' items print with their balance and
        /// packages, the synthetic printout sums them per product, and the expedition's totals
        /// take its items' quantities at the product's weight and cubage and the items' unit value.
        /// </summary>
        [Fact]
        public void ExpedicaoImprimeItensDosPedidosETotalizaAsExpedicoes()
        {
            int codPedido1, codPedido2, codExpedicao;
            using (var db = Abrir())
            {
                if (!db.Set<TAB_ConfiguradorGeral>().Any())
                    db.Set<TAB_ConfiguradorGeral>().Add(new TAB_ConfiguradorGeral { FormulaEstoqueDisponivel = "+L1" });
                // User 71's permission may already exist from the salesperson panel test.
                if (!db.Set<TAB_UsuariosPermissoes>().Any(p => p.CodUsuarios == 71))
                    db.Set<TAB_UsuariosPermissoes>().Add(new TAB_UsuariosPermissoes { CodUsuarios = 71, PermiteVisualizarRegistrosFuncionarios = PermiteVisualizarRegistrosFuncionarios.DeTodosFuncionarios });
                var cliente = new TAB_Clientes { Descricao = "ARMAZEM CENTRAL" };
                // Weight 2 and cubage 0.5 per unit, with 10 units to a sack (SC).
                var produto = new TAB_Produtos { Descricao = "SEMENTE SOJA BRS", PesoBruto = 2m, Cubagem = 0.5m, QuantidadeProdutosEmbalagem = 10m, UnidadeVenda = "KG", UnidadeVendaEmbalagem = "SC" };
                db.Set<TAB_Clientes>().Add(cliente);
                db.Set<TAB_Produtos>().Add(produto);
                db.SaveChanges();
                // Order codes are given by the application, not the table.
                var pedido1 = new TAB_Pedidos { Cod = 880001, CodEmpresas = 1, CodClientes = cliente.Cod, Numero = 501, Situacao = "A", Data = DateTime.Today };
                var pedido2 = new TAB_Pedidos { Cod = 880002, CodEmpresas = 1, CodClientes = cliente.Cod, Numero = 502, Situacao = "A", Data = DateTime.Today };
                db.Set<TAB_Pedidos>().AddRange(new[] { pedido1, pedido2 });
                db.SaveChanges();
                codPedido1 = pedido1.Cod; codPedido2 = pedido2.Cod;
                // Order 501: 30 ordered and 10 delivered leave 20 to deliver; 30 / 10 is 3 sacks.
                db.Set<TAB_PedidosItens>().Add(new TAB_PedidosItens { CodPedidos = pedido1.Cod, Item = 1, CodProdutos = produto.Cod, Quantidade = 30m, QuantidadeEntregue = 10m, ValorUnidade = 5m });
                db.Set<TAB_PedidosItens>().Add(new TAB_PedidosItens { CodPedidos = pedido2.Cod, Item = 1, CodProdutos = produto.Cod, Quantidade = 20m, ValorUnidade = 4m });
                var expedicao = new TAB_Expedicao { CodEmpresas = 1, Data = DateTime.Today, Identificacao = "CARGA 7" };
                db.TAB_Expedicao.Add(expedicao);
                db.SaveChanges();
                codExpedicao = expedicao.Cod;
                // The expedition takes 15 of order 501's item and all 20 of order 502's, 35 in
                // total.
                db.TAB_ExpedicaoItens.Add(new TAB_ExpedicaoItens { CodExpedicao = expedicao.Cod, CodPedidos = pedido1.Cod, ItemPedido = 1, CodProdutos = produto.Cod, Quantidade = 15m });
                db.TAB_ExpedicaoItens.Add(new TAB_ExpedicaoItens { CodExpedicao = expedicao.Cod, CodPedidos = pedido2.Cod, ItemPedido = 1, CodProdutos = produto.Cod, Quantidade = 20m });
                db.SaveChanges();
            }

            using (var db = Abrir())
            {
                db.UsuarioAtivo = new TAB_Usuarios { Cod = 71, CodEmpresas = 1 };
                db.SessionUser = new SessionUser { Cod = 71, CodEmpresa = 1 };
                var filtros = new FiltrosExpedicaoPedidosItens { CodPedidos = new List<int> { codPedido1, codPedido2 }, Ordem = 1, Analitico = true, ModoImpressao = Jalritor.Util.ModoImpressao.WORD };
                string analitico = Encoding.UTF8.GetString(new ExpedicaoRelatorio(null, db).GerarBytesRelatorioItens(filtros));
                // Order 501: 30 ordered, 20 still to deliver, three sacks of ten.
                Assert.Matches("<td>3 SC</td><td></td><td></td><td></td><td>30([.,]0+)?</td><td>20([.,]0+)?</td>", analitico);

                filtros.Analitico = false;
                // The synthetic printout in order 3 sums per product: ordered 30 + 20 = 50, still
                // to deliver 20 + 20 = 40.
                filtros.Ordem = 3;
                string sintetico = Encoding.UTF8.GetString(new ExpedicaoRelatorio(null, db).GerarBytesRelatorioItens(filtros));
                Assert.Matches("<td>50([.,]0+)?</td><td>40([.,]0+)?</td>", sintetico);

                var expedicoes = new ConsultarExpedicao(db).CarregarDadosExpedicoes(new FiltrosExpedicao { CodExpedicao = codExpedicao }).ToList();
                var carga = Assert.Single(expedicoes);
                Assert.Equal(new[] { codPedido1, codPedido2 }, carga.CodPedidos.OrderBy(x => x));
                // 35 units give weight 35 × 2 = 70, cubage 35 × 0.5 = 17.5, and value 15 × 5 + 20
                // × 4 = 155.
                Assert.Equal(35m, carga.QuantidadeTotal);
                Assert.Equal(70m, carga.PesoTotal);
                Assert.Equal(17.5m, carga.CubagemTotal);
                Assert.Equal(155m, carga.ValorTotal);

                // Empty filters choose no orders, and the report throws.
                Assert.Throws<Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException>(() => new ExpedicaoRelatorio(null, db).GerarBytesRelatorioItens(new FiltrosExpedicaoPedidosItens()));
            }
        }
    
        /// <summary>
        /// The purchase assistant: a product sold in two periods (net of a return) has its monthly
        /// quantities, total and monthly average; the suggestion tops the stock up to one month of
        /// average sales in whole packages. Lines the user took out leave the grid, which then shows
        /// its empty state.
        /// </summary>
        [Fact]
        public void AuxiliarDeComprasSugereACompraPelaMediaMensalEmEmbalagens()
        {
            // Uses last year, so every sale month is already past whatever today is.
            int ano = DateTime.Today.Year - 1;
            int codProduto;
            using (var db = Abrir())
            {
                if (!db.Set<TAB_ConfiguradorGeral>().Any())
                    db.Set<TAB_ConfiguradorGeral>().Add(new TAB_ConfiguradorGeral { FormulaEstoqueDisponivel = "+L1" });
                var produto = new TAB_Produtos { Descricao = "OLEO LUBRIFICANTE 1L", QuantidadeProdutosEmbalagem = 10m, UnidadeVendaEmbalagem = "CX" };
                db.Set<TAB_Produtos>().Add(produto);
                db.SaveChanges();
                codProduto = produto.Cod;
                db.Set<TAB_ProdutosEstoque>().Add(new TAB_ProdutosEstoque { CodEmpresas = 1, CodClientes = 0, CodProdutos = produto.Cod, TipoEstoque = 1, Lote = "", NumeroSerie = "", LocalEstoque = "", EstoqueAtual = 12m, Custo = 7.5m });
                // Invoice codes count up from 7700, one per call of Venda.
                int nota = 7700;
                void Venda(int mes, decimal quantidade, bool devolucao = false)
                {
                    nota++;
                    db.Set<V_Notas>().Add(new V_Notas { CodNotas = nota, CodNotasItens = nota, CodEmpresas = 1, DataEmissao = new DateTime(ano, mes, 15), CodClientes = 1, CodProdutos = produto.Cod,
                        Tipo = !devolucao, VendaMercadorias = !devolucao, DevolucaoNotaOrigem = devolucao, QuantidadeLiquida = quantidade });
                }
                // January 10; February 20 less a return of 5, that is 15; March 30. Total 55.
                Venda(1, 10m);
                Venda(2, 20m);
                Venda(2, 5m, true);
                Venda(3, 30m);
                db.SaveChanges();
            }

            using (var db = Abrir())
            {
                db.SessionUser = new SessionUser { Cod = 1, CodEmpresa = 1 };
                var filtros = new FiltrosAuxiliarCompras
                {
                    CodEmpresas = new List<int> { 1 },
                    Periodos = new List<Periodo>
                    {
                        new Periodo { SequencialPeriodo = 1, DataInicial = new DateTime(ano, 1, 1), DataFinal = new DateTime(ano, 2, 28) },
                        new Periodo { SequencialPeriodo = 2, DataInicial = new DateTime(ano, 3, 1), DataFinal = new DateTime(ano, 3, 31) }
                    }
                };
                var linha = Assert.Single(new Jalritor.ERP.Dominio.Relatorios.AuxiliarCompras.AuxiliarCompras(db).CarregarDados(filtros), x => x.Cod == codProduto);
                Assert.Equal(55m, linha.TotalVendas);
                // 55 over three months gives 18.33.
                Assert.Equal(18.33m, linha.MediaGeral);
                Assert.Equal(12m, linha.Estoque);
                // Stock of 12 against an average of 18.33 falls short by 6.33, which rounds up to
                // one box of 10.
                Assert.Equal(10m, linha.SugestaoCompra);
                Assert.Contains("1º Período", linha.Periodo1);
                Assert.Contains(">fev<", linha.Periodo1.Replace("<b>", ">").Replace("</b>", "<"));
                Assert.Contains("2º Período", linha.Periodo2);
                // Only two periods are given, so the third is empty.
                Assert.Equal(string.Empty, linha.Periodo3);

                var grade = new Jalritor.Util.UI.Controls.RadGrid();
                // MediaGeral is among the named columns so its visibility can be checked after
                // binding.
                foreach (var coluna in new[] { "QuantidadeProdutosEmbalagem", "MediaGeral", "TotalVendas", "Empresa", "Periodo1", "Periodo2", "Periodo3", "Periodo4", "Periodo5", "EstoqueMinimoSugerido" })
                    grade.MasterTableView.Columns.Add(new Telerik.Web.UI.GridBoundColumn { UniqueName = coluna });
                // Excluding the product (company 0) takes its only line out.
                filtros.Excluidos.Add(new ProdutoExcluido { CodProduto = codProduto, CodEmpresa = 0 });
                var restantes = new Jalritor.ERP.Dominio.Relatorios.AuxiliarCompras.Componentes(db).MontaRadGridAuxiliarCompras(grade, filtros, dados: new List<MV_AuxiliarCompras> { linha });
                // No lines remain, and in the empty state the MediaGeral column is hidden.
                Assert.Empty(restantes);
                Assert.False(grade.MasterTableView.GetColumn("MediaGeral").Visible);
            }
        }
    }
}
