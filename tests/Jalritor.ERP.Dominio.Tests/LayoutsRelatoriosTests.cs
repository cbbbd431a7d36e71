/*
 * Builds this ERP's reports against a SQL Server database named ERP on the class fixture's server,
 * then asserts on the text lines extracted from each PDF they produce. The constructor creates the
 * database, copies the CREATE TABLE statements for a fixed list of tables out of the model's
 * generated script, and seeds one configuration row and user 1. Tests add rows through Nota and
 * plain entity adds, then run a report either through GerarBytes, which returns the PDF, or
 * through NaSessao, which sets up a web request and takes the PDF the report leaves in the
 * session. Linhas splits the PDF into lines, and Linha picks the single line that holds a given
 * cell.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Impressao.Remessas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Impressao.Remessas.ModelView;
using Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes;
using Jalritor.ERP.Dominio.Relatorios.Financeiro.ConciliacaoBancaria;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.Apuracao.ImpressaoApuracao;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.Apuracao.ImpressaoApuracao.ModelView;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.DemonstrativoRessarcimentoIcmsST;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.Royalties;
using Jalritor.ERP.Dominio.Relatorios.Notas.RelacaoNotas;
using Jalritor.ERP.Dominio.Relatorios.OrdemEntrega;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// Reports whose plain layouts (Rec_*.resx) were added, built from their filters on rows of the
    /// context over the SQL Server stand-in, read from the PDF they give; and the data a contract
    /// template is filled with.
    /// </summary>
    public class LayoutsRelatoriosTests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public LayoutsRelatoriosTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                // This runs once per test because xUnit builds a new instance for each test. The
                // guard keeps the database that earlier tests and runs filled.
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                // CreateDatabaseScript returns the DDL for the whole model. Only selected
                // statements from it are run below.
                string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
                // These are the tables the reports below read. The VIEW_ entries are created here
                // as tables as well, which works only because the script contains a create table
                // statement for them, as the assertion checks.
                foreach (string tabela in new[] { "TAB_ConfiguradorGeral", "TAB_Empresas", "TAB_Cidades", "TAB_Clientes", "TAB_ClientesInscricoes", "TAB_Funcionarios",
                    "TAB_Telefones", "TAB_NaturezaOperacao", "TAB_Notas", "TAB_NotasItens", "TAB_NotasItensLote", "TAB_NotasFormasPagamento", "TAB_PreVenda",
                    "TAB_Produtos", "TAB_ProdutosGrupos", "TAB_ProdutosMarcas", "TAB_ProdutosGradeTipo", "TAB_ProdutosCodigoBarra", "TAB_Pedidos",
                    "VIEW_ProdutosEstoqueLocalEstoque", "TAB_Bancos", "TAB_BandeirasCartao", "TAB_FinanceiroTitulos", "TAB_FinanceiroTitulosPagamentos",
                    "TAB_FinanceiroTitulosSituacao", "TAB_Romaneios", "TAB_ClientesEnderecos", "TAB_Usuarios", "TAB_UsuariosEmpresas", "TAB_UsuariosGruposUsuarios",
                    "TAB_UsuariosNaturezaOperacao", "TAB_UsuariosFuncionarios", "TAB_UsuariosPermissoes", "TAB_Aplicacoes", "TAB_Categorias", "TAB_CentrosCusto",
                    "TAB_SubCentrosCusto", "TAB_Condicoes", "TAB_Motivos", "TAB_NotasCentrosCusto", "TAB_ProdutosAplicacoes", "TAB_ProdutosFornecedores", "TAB_ProdutosGrade",
                    "TAB_ProdutosPrecosTipos", "VIEW_NotasItensPesos", "TAB_UsuariosCondicoes", "TAB_UsuariosBancos", "TAB_UsuariosProdutosPrecosTipos",
                    "TAB_FinanceiroBancosCaixa", "TAB_FinanceiroBancosCaixaExtratos", "TAB_FinanceiroBancosCaixaExtratosConciliacao", "TAB_FinanceiroTitulosCobranca",
                    "TAB_ContabilidadePlanoContas", "TAB_NotasItensRessarcimentoICMSST", "TAB_Contratos", "TAB_ContratosItensAtendidos", "TAB_ClientesCategoria", "TAB_ClientesEmail", "TAB_ClientesFuncionarios" })
                {
                    // The lazy match runs from the table's "create table" to the first ");", which
                    // yields exactly one statement. Constraints that the script writes in separate
                    // statements are never run.
                    var criar = Regex.Match(script, @"create table \[dbo\]\.\[" + tabela + @"\] \([\s\S]*?\);", RegexOptions.IgnoreCase);
                    // The table name is the failure message, so a name missing from the script
                    // fails the constructor and identifies itself.
                    Assert.True(criar.Success, tabela);
                    // The trailing ';' is removed, and the OBJECT_ID guard skips any table already
                    // created by an earlier run.
                    db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL " + criar.Value.TrimEnd(';'));
                }
                // The configuration row is seeded once, and later tests and runs find it already
                // in place.
                if (!db.Set<TAB_ConfiguradorGeral>().Any())
                {
                    db.Set<TAB_ConfiguradorGeral>().Add(new TAB_ConfiguradorGeral { ViasOrdemEntrega = 1 });
                    db.SaveChanges();
                }
                if (!db.Set<TAB_Usuarios>().Any())
                {
                    // The session's user 1, who sees every employee's records.
                    db.Set<TAB_Usuarios>().Add(new TAB_Usuarios { Descricao = "OPERADOR" });
                    // CodUsuarios = 1 relies on the user added just above getting identity 1,
                    // which holds only when the table has never held a row.
                    db.Set<TAB_UsuariosPermissoes>().Add(new TAB_UsuariosPermissoes { CodUsuarios = 1, PermiteVisualizarRegistrosFuncionarios = PermiteVisualizarRegistrosFuncionarios.DeTodosFuncionarios });
                    db.SaveChanges();
                }
            }
        }

        /// <summary>
        /// Each call returns a new context on the ERP database.
        /// </summary>
        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        /// <summary>The PDF's text lines (the viewer writes one line of text a row, its cells joined by " | ").</summary>
        private static List<string> Linhas(byte[] pdf)
        {
            // ISO-8859-1 maps each byte to one character, so accented text such as the "À Prazo"
            // cell reaches the assertions intact. The pattern captures what sits between "(" and
            // ") Tj" on a single line, one match per text line.
            return Regex.Matches(Encoding.GetEncoding("ISO-8859-1").GetString(pdf), @"\(([^\n]*)\) Tj").Cast<Match>().Select(m => m.Groups[1].Value).ToList();
        }

        private static string Linha(List<string> linhas, string celula)
        {
            // Padding both sides with " | " makes the cell match whole: "9501" does not match a
            // cell such as "19501" or "9501/1". The method returns null when no line matches and
            // throws when more than one does.
            return linhas.SingleOrDefault(l => (" | " + l + " | ").Contains(" | " + celula + " | "));
        }

        /// <summary>
        /// A client and company in one city, a sale note of the two of them.
        /// </summary>
        private TAB_Notas Nota(DataBaseEntities db, long numero, string cliente)
        {
            // Every call adds a new city, company, client and nature, so each test gets its own
            // company code. Reports filter on that code, which keeps out the rows other tests left
            // in the shared database.
            var cidade = new TAB_Cidades { Descricao = "PASSO FUNDO", Estado = "RS" };
            db.Set<TAB_Cidades>().Add(cidade);
            // Saving here assigns cidade.Cod before the company and the client reference it, just
            // as the next save assigns the codes the note needs.
            db.SaveChanges();
            var empresa = new TAB_Empresas { Descricao = "MATRIZ", RazaoSocial = "AGRO MATRIZ LTDA", Endereco = "RUA UM", EnderecoNr = "10", CodCidades = cidade.Cod };
            var cli = new TAB_Clientes { Descricao = cliente, TipoPessoa = true, CNPJ = "11222333000181", CodCidades = cidade.Cod, Endereco = "RUA DOIS", EnderecoNumero = "20", EnderecoComplemento = "" };
            var natureza = new TAB_NaturezaOperacao { Descricao = "VENDA DE MERCADORIAS" };
            db.Set<TAB_Empresas>().Add(empresa);
            db.Set<TAB_Clientes>().Add(cli);
            db.Set<TAB_NaturezaOperacao>().Add(natureza);
            db.SaveChanges();
            // The note is issued on 02/03/2026 with Situacao "N" and Tipo true. Tests that add
            // more notes copy these values onto the notes they expect in a report.
            var nota = new TAB_Notas { CodEmpresas = empresa.Cod, CodClientes = cli.Cod, CodNaturezaOperacao = natureza.Cod, NumeroNota = numero, DataEmissao = new DateTime(2026, 3, 2), Situacao = "N", Tipo = true };
            db.Set<TAB_Notas>().Add(nota);
            db.SaveChanges();
            return nota;
        }

        [Fact]
        public void OrdemEntregaTrazItensPagamentosETotaisDaNota()
        {
            int codNota, codEmpresa, codCliente;
            using (var db = Abrir())
            {
                var nota = Nota(db, 7301, "FAZENDA BOA VISTA");
                codNota = nota.Cod;
                codCliente = nota.CodClientes;
                codEmpresa = nota.CodEmpresas;
                var mercadorias = new TAB_ProdutosGrupos { Descricao = "INSUMOS", Familia = "01" };
                var servicos = new TAB_ProdutosGrupos { Descricao = "SERVICOS", Familia = "09" };
                // Two groups let goods and services land in separate totals.
                db.Set<TAB_ProdutosGrupos>().AddRange(new[] { mercadorias, servicos });
                db.SaveChanges();
                var adubo = new TAB_Produtos { Descricao = "ADUBO NPK", UnidadeVenda = "SC", CodProdutosGrupos = mercadorias.Cod };
                var frete = new TAB_Produtos { Descricao = "APLICACAO", UnidadeVenda = "HA", CodProdutosGrupos = servicos.Cod };
                db.Set<TAB_Produtos>().AddRange(new[] { adubo, frete });
                db.SaveChanges();
                // Each ValorTotal is stored directly: 10 × 95 = 950 and 5 × 40 = 200.
                db.Set<TAB_NotasItens>().AddRange(new[]
                {
                    new TAB_NotasItens { CodNotas = codNota, CodProdutos = adubo.Cod, QuantidadeLiquida = 10, ValorUnitario = 95m, ValorTotal = 950m },
                    new TAB_NotasItens { CodNotas = codNota, CodProdutos = frete.Cod, QuantidadeLiquida = 5, ValorUnitario = 40m, ValorTotal = 200m }
                });
                // These are two receivable titles on the note, 650 + 500 = 1150, which equals the
                // items' total.
                db.Set<TAB_FinanceiroTitulos>().AddRange(new[]
                {
                    new TAB_FinanceiroTitulos { Tipo = "R", CodEmpresas = codEmpresa, CodClientes = nota.CodClientes, CodNotas = codNota, Numero = "7301/1", Valor = 650m, DataVencimento = new DateTime(2026, 4, 2) },
                    new TAB_FinanceiroTitulos { Tipo = "R", CodEmpresas = codEmpresa, CodClientes = nota.CodClientes, CodNotas = codNota, Numero = "7301/2", Valor = 500m, DataVencimento = new DateTime(2026, 5, 2) }
                });
                db.SaveChanges();
            }

            List<string> linhas;
            using (var db = Abrir())
                linhas = Linhas(new OrdemEntrega(null, db).GerarBytes(new MV_FiltrosOrdemEntrega { CodNotas = codNota, CodEmpresas = codEmpresa.ToString() }));

            // Goods 950 and the service group's (family 09) 200, net of the note's charges (none).
            Assert.Contains(string.Format("ValorTotalProdutos: {0:N2}", 950m), linhas);
            Assert.Contains(string.Format("ValorTotalServicos: {0:N2}", 200m), linhas);
            Assert.Contains(string.Format("ValorLiquido: {0:N2}", 1150m), linhas);
            // The client cell reads "code - name", and the note number must be another cell on
            // that same line.
            Assert.Contains("| 7301 |", Linha(linhas, codCliente + " - FAZENDA BOA VISTA"));
            Assert.Contains(string.Format("| {0} |", 950.0000m), Linha(linhas, "ADUBO NPK"));
            Assert.Contains(string.Format("| {0} |", 200.0000m), Linha(linhas, "APLICACAO"));
            // The note's two term titles, as its payment forms.
            Assert.Equal(new[] { string.Format("{0}", 650.0000m), string.Format("{0}", 500.0000m) },
                linhas.Where(l => l.Contains("| À Prazo |")).Select(l => l.Split(new[] { " | " }, StringSplitOptions.None)[2]));
        }

        [Fact]
        public void RemessaCobrancaListaOsBoletosDaRemessaComOUsuario()
        {
            // The slips travel in the filter rather than being read from the database, so the
            // report lists exactly these two.
            var boletos = new List<MV_RemessaCobranca>
            {
                new MV_RemessaCobranca { Data = new DateTime(2026, 3, 3), Numero = "4711/1", NossoNumero = "00012345", Cliente = "FAZENDA AURORA", Emissao = new DateTime(2026, 3, 2), Vencimento = new DateTime(2026, 4, 2), Valor = 750.25m },
                new MV_RemessaCobranca { Data = new DateTime(2026, 3, 3), Numero = "4712/1", NossoNumero = "00012346", Cliente = "SITIO ALVORADA", Emissao = new DateTime(2026, 3, 2), Vencimento = new DateTime(2026, 4, 9), Valor = 99.75m }
            };

            List<string> linhas;
            using (var db = Abrir())
            {
                // Setting the active user to user 1 is what puts "Usuario: OPERADOR" on the
                // report.
                db.UsuarioAtivo = db.TAB_Usuarios.Find(1);
                linhas = Linhas(new Remessas(null, db).GerarBytes(new FiltrosRemessaCobranca { CodEmpresas = 1, Empresa = "MATRIZ", Banco = "BANCO DO SUL", NumeroRemessa = 58, RemessasCobranca = boletos }));
            }

            Assert.Contains("NumeroRemessa: 58", linhas);
            Assert.Contains("Usuario: OPERADOR", linhas);
            // The literal dates expect the current culture to print DateTime as day/month/year
            // with a time part, and the values are formatted in that same culture.
            Assert.EndsWith(string.Format("| FAZENDA AURORA | 02/03/2026 00:00:00 | 02/04/2026 00:00:00 | {0}", 750.25m), Linha(linhas, "00012345"));
            Assert.EndsWith(string.Format("| SITIO ALVORADA | 02/03/2026 00:00:00 | 09/04/2026 00:00:00 | {0}", 99.75m), Linha(linhas, "00012346"));
        }

        /// <summary>
        /// The PDF a screen's report leaves in the session of its web request (the panel of a page,
        /// where the report registers the script that opens the file).
        /// </summary>
        private static List<string> NaSessao(Action<System.Web.UI.UpdatePanel, DataBaseEntities> gerar, Func<DataBaseEntities> abrir)
        {
            // The delegate returned here restores the saved configuration in finally.
            // HttpContext.Current is cleared as well, so a failing report leaves no request behind
            // for the next test.
            var configuracao = RequisicaoWeb.GuardaConfiguracao();
            var sessao = RequisicaoWeb.AbrirComSessao("layouts", "Relatorio.aspx");
            try
            {
                using (var db = abrir())
                {
                    // Both the active user and SessionUser (user 1, company 1) are set before the
                    // report runs.
                    db.UsuarioAtivo = db.TAB_Usuarios.Find(1);
                    db.SessionUser = new SessionUser { Cod = 1, CodEmpresa = 1 };
                    var pagina = new System.Web.UI.Page();
                    var painel = new System.Web.UI.UpdatePanel();
                    // The panel must sit inside a page's Controls before the report receives it.
                    pagina.Controls.Add(painel);
                    gerar(painel, db);
                }
                // This runs after the context is disposed. The session must hold exactly one
                // MemoryStream, otherwise Single throws, and that stream's bytes are handed to
                // Linhas.
                return Linhas(Enumerable.Range(0, sessao.Count).Select(i => sessao[i]).OfType<MemoryStream>().Single().ToArray());
            }
            finally
            {
                System.Web.HttpContext.Current = null;
                configuracao();
            }
        }

        [Fact]
        public void RelacaoNotasSomaPesoEFreteDosRomaneiosPorTransportador()
        {
            int codEmpresa, codTransportador;
            using (var db = Abrir())
            {
                var primeira = Nota(db, 8101, "CEREALISTA LESTE");
                codEmpresa = primeira.CodEmpresas;
                var transportador = new TAB_Clientes { Descricao = "TRANSPORTADORA RAPIDA" };
                db.Set<TAB_Clientes>().Add(transportador);
                db.SaveChanges();
                codTransportador = transportador.Cod;
                var segunda = new TAB_Notas { CodEmpresas = codEmpresa, CodClientes = primeira.CodClientes, CodNaturezaOperacao = primeira.CodNaturezaOperacao, NumeroNota = 8102, DataEmissao = new DateTime(2026, 3, 4), Situacao = "N", Tipo = true };
                // This note has the same data as the others but a company code 100 above the
                // test's. The filter does not select that code, and no such company is created.
                var outraEmpresa = new TAB_Notas { CodEmpresas = codEmpresa + 100, CodClientes = primeira.CodClientes, CodNaturezaOperacao = primeira.CodNaturezaOperacao, NumeroNota = 8103, DataEmissao = new DateTime(2026, 3, 4), Situacao = "N", Tipo = true };
                db.Set<TAB_Notas>().AddRange(new[] { segunda, outraEmpresa });
                db.SaveChanges();
                // The carrier is set after the first save, and these tracked notes are saved
                // together with the tickets below.
                foreach (var nota in new[] { primeira, segunda, outraEmpresa })
                    nota.CodTransportadores = transportador.Cod;
                db.Set<TAB_Romaneios>().AddRange(new[]
                {
                    new TAB_Romaneios { CodNotas = primeira.Cod, Placa = "ABC1D23", PesoLiquido = 25500, ValorFreteTonelada = 80m, DataEmissao = primeira.DataEmissao },
                    new TAB_Romaneios { CodNotas = segunda.Cod, Placa = "XYZ9K88", PesoLiquido = 10000, ValorFreteTonelada = 80m, DataEmissao = segunda.DataEmissao },
                    new TAB_Romaneios { CodNotas = outraEmpresa.Cod, Placa = "OUT0A00", PesoLiquido = 5000, ValorFreteTonelada = 80m, DataEmissao = outraEmpresa.DataEmissao }
                });
                db.SaveChanges();
            }

            // The period covers all three notes, so only the company filter keeps 8103 out.
            var linhas = NaSessao((painel, db) => new RelacaoNotas(painel, db).Gerar(new FiltroRelacaoNotas
            {
                CodEmpresas = new List<int> { codEmpresa }, Empresas = new List<string> { "MATRIZ" }, DataInicial = new DateTime(2026, 3, 1), DataFinal = new DateTime(2026, 3, 31), Tipo = 3
            }), Abrir);

            // Each ticket's net kg at 80 per ton: 25,500 kg give 2,040.00 and 10,000 kg 800.00; the
            // carrier's line sums them; the other company's note stays out.
            Assert.Contains(linhas, l => l.Contains("| 8101 |") && l.Contains(string.Format("| ABC1D23 | {0} | {1} | {2} |", 25500.0000m, 80.00m, 2040.00m)));
            Assert.Contains(linhas, l => l.Contains("| 8102 |") && l.Contains(string.Format("| XYZ9K88 | {0} | {1} | {2} |", 10000.0000m, 80.00m, 800.00m)));
            // The carrier's line holds its code, its name, the total weight (25,500 + 10,000) and
            // the total freight (2,040 + 800).
            Assert.Contains(string.Format("{0} | TRANSPORTADORA RAPIDA | {1} | {2}", codTransportador, 35500.0000m, 2840.00m), linhas);
            Assert.DoesNotContain(linhas, l => l.Contains("| 8103 |"));
        }

        [Fact]
        public void RelacaoNotasListaANotaSemTransportadorSobOCodigoZero()
        {
            int codEmpresa;
            using (var db = Abrir())
                codEmpresa = Nota(db, 8201, "ARMAZEM SUL").CodEmpresas;

            var linhas = NaSessao((painel, db) => new RelacaoNotas(painel, db).Gerar(new FiltroRelacaoNotas
            {
                CodEmpresas = new List<int> { codEmpresa }, Empresas = new List<string> { "MATRIZ" }, DataInicial = new DateTime(2026, 3, 1), DataFinal = new DateTime(2026, 3, 31), Tipo = 3
            }), Abrir);

            // Listed in the carrier's subreport of code 0, not only in the grand total after it
            int transportador = linhas.FindIndex(l => l.StartsWith("0 | Transporte Sem Cadastro |"));
            // IndexOf returns -1 when the grand total line is missing.
            int total = linhas.IndexOf("TotalGeral / MV_MovimentoTransportador");
            // A lower bound of 0 also fails when the carrier line is missing (FindIndex returns
            // -1), and the check requires that line to come before the grand total.
            Assert.InRange(transportador, 0, total);
            // GetRange spans from the carrier line up to the grand total line, not including it.
            Assert.Contains(linhas.GetRange(transportador, total - transportador), l => l.Contains("| 8201 |"));
        }

        [Fact]
        public void MovimentacoesListaAsNotasDoPeriodoComSeusItensETotais()
        {
            int codEmpresa;
            using (var db = Abrir())
            {
                var primeira = Nota(db, 9201, "SITIO PRIMAVERA");
                codEmpresa = primeira.CodEmpresas;
                var segunda = new TAB_Notas { CodEmpresas = codEmpresa, CodClientes = primeira.CodClientes, CodNaturezaOperacao = primeira.CodNaturezaOperacao, NumeroNota = 9202, DataEmissao = new DateTime(2026, 3, 9), Situacao = "N", Tipo = true };
                // This note is dated 09/04/2026, outside the March filter.
                var foraDoPeriodo = new TAB_Notas { CodEmpresas = codEmpresa, CodClientes = primeira.CodClientes, CodNaturezaOperacao = primeira.CodNaturezaOperacao, NumeroNota = 9203, DataEmissao = new DateTime(2026, 4, 9), Situacao = "N", Tipo = true };
                db.Set<TAB_Notas>().AddRange(new[] { segunda, foraDoPeriodo });
                var grupo = new TAB_ProdutosGrupos { Descricao = "SEMENTES", Familia = "01" };
                db.Set<TAB_ProdutosGrupos>().Add(grupo);
                // A single save gives both new notes and the group their codes before the products
                // and items reference them.
                db.SaveChanges();
                var milho = new TAB_Produtos { Descricao = "SEMENTE MILHO", UnidadeVenda = "SC", CodProdutosGrupos = grupo.Cod };
                var soja = new TAB_Produtos { Descricao = "SEMENTE SOJA", UnidadeVenda = "SC", CodProdutosGrupos = grupo.Cod };
                db.Set<TAB_Produtos>().AddRange(new[] { milho, soja });
                db.SaveChanges();
                // Note 9201 sums 4 + 2 = 6 units and 1,200 + 500 = 1,700, note 9202 has 6 units
                // and 1,500, and note 9203 holds one item in April.
                db.Set<TAB_NotasItens>().AddRange(new[]
                {
                    new TAB_NotasItens { CodNotas = primeira.Cod, CodProdutos = milho.Cod, QuantidadeLiquida = 4, ValorUnitario = 300m, ValorTotal = 1200m },
                    new TAB_NotasItens { CodNotas = primeira.Cod, CodProdutos = soja.Cod, QuantidadeLiquida = 2, ValorUnitario = 250m, ValorTotal = 500m },
                    new TAB_NotasItens { CodNotas = segunda.Cod, CodProdutos = soja.Cod, QuantidadeLiquida = 6, ValorUnitario = 250m, ValorTotal = 1500m },
                    new TAB_NotasItens { CodNotas = foraDoPeriodo.Cod, CodProdutos = soja.Cod, QuantidadeLiquida = 1, ValorUnitario = 250m, ValorTotal = 250m }
                });
                db.SaveChanges();
            }

            var linhas = NaSessao((painel, db) => new Movimentacoes(painel, db).Gerar(new FiltrosMovimentacoes
            {
                CodEmpresas = new List<int> { codEmpresa }, Empresas = new List<string> { "MATRIZ" }, DataInicial = new DateTime(2026, 3, 1), DataFinal = new DateTime(2026, 3, 31),
                Analise = "N", TipoAnalise = TipoAnalise.Analitica, Ordem = "0"
            }), Abrir);

            // Each note of March with its quantity and value summed over its items; April's note stays out.
            Assert.Contains(linhas, l => l.Contains("| 9201 |") && l.EndsWith(string.Format("| {0} | {1}", 6.0000m, 1700.0000m)));
            Assert.Contains(linhas, l => l.Contains("| 9202 |") && l.EndsWith(string.Format("| {0} | {1}", 6.0000m, 1500.0000m)));
            // The empty cells and the two False cells between the unit and the quantity are
            // matched exactly as printed.
            Assert.Contains(linhas, l => l.Contains("| 9201 |") && l.Contains(string.Format("| SEMENTE MILHO | SC |  |  |  | False | False | {0} | {1} | {2} |", 4.0000m, 300m, 1200.0000m)));
            Assert.Contains(linhas, l => l.Contains("| 9202 |") && l.Contains(string.Format("| SEMENTE SOJA | SC |  |  |  | False | False | {0} | {1} | {2} |", 6.0000m, 250m, 1500.0000m)));
            Assert.DoesNotContain(linhas, l => l.Contains("| 9203 |"));
        }

        /// <summary>
        /// The summary of customers without sales, filtered by an auxiliary salesperson who sold in
        /// the period: it keeps the customer linked to that salesperson besides its own, not the one
        /// whose own salesperson that is.
        /// </summary>
        [Fact]
        public void MovimentacoesResumoClientesSemVendaFiltraPeloVendedorAuxiliarDoCliente()
        {
            int codEmpresa, codAuxiliar;
            using (var db = Abrir())
            {
                var nota = Nota(db, 9251, "SITIO BELA VISTA");
                codEmpresa = nota.CodEmpresas;
                var titular = new TAB_Funcionarios { Descricao = "ANA TITULAR" };
                var auxiliar = new TAB_Funcionarios { Descricao = "BETO AUXILIAR" };
                db.Set<TAB_Funcionarios>().AddRange(new[] { titular, auxiliar });
                var produto = new TAB_Produtos { Descricao = "ADUBO FOLIAR", UnidadeVenda = "LT" };
                db.Set<TAB_Produtos>().Add(produto);
                db.SaveChanges();
                codAuxiliar = auxiliar.Cod;
                // The note, dated in March by Nota, names the auxiliary in CodVendedorAuxiliar, so
                // he counts as having sold in the period. The change is saved with the item below.
                nota.CodVendedorAuxiliar = auxiliar.Cod;
                db.Set<TAB_NotasItens>().Add(new TAB_NotasItens { CodNotas = nota.Cod, CodProdutos = produto.Cod, QuantidadeLiquida = 1, ValorUnitario = 90m, ValorTotal = 90m });
                // Neither customer has any note, so both are customers without sales. The city is
                // copied from the note's client, which is found by its code.
                var atendido = new TAB_Clientes { Descricao = "FAZENDA ATENDIDA", Ativo = true, Cliente = true, CodVendedores = titular.Cod, CodCidades = db.TAB_Clientes.Find(nota.CodClientes).CodCidades };
                var doAuxiliar = new TAB_Clientes { Descricao = "FAZENDA DO BETO", Ativo = true, Cliente = true, CodVendedores = auxiliar.Cod, CodCidades = atendido.CodCidades };
                db.Set<TAB_Clientes>().AddRange(new[] { atendido, doAuxiliar });
                db.SaveChanges();
                // The link row needs atendido.Cod, hence the save before it. doAuxiliar gets no
                // link row.
                db.Set<TAB_ClientesFuncionarios>().Add(new TAB_ClientesFuncionarios { CodClientes = atendido.Cod, CodFuncionarios = auxiliar.Cod });
                db.SaveChanges();
            }

            var linhas = NaSessao((painel, db) => new Movimentacoes(painel, db).Gerar(new FiltrosMovimentacoes
            {
                CodEmpresas = new List<int> { codEmpresa }, Empresas = new List<string> { "MATRIZ" }, DataInicial = new DateTime(2026, 3, 1), DataFinal = new DateTime(2026, 3, 31),
                Analise = "N", TipoAnalise = TipoAnalise.Analitica, Ordem = "0", ResumoClientesSemVenda = true, CodFuncionariosAuxiliar = new List<int> { codAuxiliar }
            }), Abrir);

            // The customer's line shows the auxiliary's code followed by a False cell.
            Assert.Contains(linhas, l => l.Contains("| FAZENDA ATENDIDA |") && l.Contains("| " + codAuxiliar + " | False"));
            Assert.DoesNotContain(linhas, l => l.Contains("FAZENDA DO BETO"));
        }

        [Fact]
        public void ConciliacaoBancariaCasaExtratoEBancoESomaOSaldoDoDia()
        {
            int codBanco;
            var dia = new DateTime(2026, 3, 10);
            using (var db = Abrir())
            {
                var banco = new TAB_Bancos { Descricao = "BANCO CONCILIADO" };
                db.Set<TAB_Bancos>().Add(banco);
                db.SaveChanges();
                codBanco = banco.Cod;
                // On the statement side there is a 500 deposit and a -120 fee. On the bank side
                // there is a 500 receipt (Tipo true) and a 75 payment (Tipo false), and the
                // payment counts as an outflow in the day's balance.
                var deposito = new TAB_FinanceiroBancosCaixaExtratos { CodBancos = codBanco, Data = dia, Documento = "D1", Historico = "DEP CLIENTE", Valor = 500m };
                var tarifa = new TAB_FinanceiroBancosCaixaExtratos { CodBancos = codBanco, Data = dia, Documento = "T1", Historico = "TARIFA PACOTE", Valor = -120m };
                var recebimento = new TAB_FinanceiroBancosCaixa { CodBancos = codBanco, Data = dia, Numero = "R1", Historico = "RECEBIMENTO TITULO", Valor = 500m, Tipo = true };
                var pagamento = new TAB_FinanceiroBancosCaixa { CodBancos = codBanco, Data = dia, Numero = "P1", Historico = "PAGTO FORNECEDOR", Valor = 75m, Tipo = false };
                db.Set<TAB_FinanceiroBancosCaixaExtratos>().AddRange(new[] { deposito, tarifa });
                db.Set<TAB_FinanceiroBancosCaixa>().AddRange(new[] { recebimento, pagamento });
                db.SaveChanges();
                // Only the deposit and the receipt are linked, so the fee and the payment stay
                // unmatched.
                db.Set<TAB_FinanceiroBancosCaixaExtratosConciliacao>().Add(new TAB_FinanceiroBancosCaixaExtratosConciliacao { CodFinanceiroBancosCaixa = recebimento.Cod, CodFinanceiroBancosCaixaExtratos = deposito.Cod });
                db.SaveChanges();
            }

            List<string> linhas;
            using (var db = Abrir())
                linhas = Linhas(new ConciliacaoBancaria(null, db).GerarBytes(new FiltrosConciliacaoBancaria { CodBancos = codBanco, Banco = "BANCO CONCILIADO", CodEmpresas = 1, DataInicial = dia, DataFinal = dia }));

            Assert.EndsWith("| Conciliado", Linha(linhas, "DEP CLIENTE"));
            // The matched deposit shares its line with the receipt's cells.
            Assert.Contains(string.Format("| RECEBIMENTO TITULO | R1 | 0 |  | {0:N2} |", 500m), Linha(linhas, "DEP CLIENTE"));
            Assert.EndsWith("| NaoConciliado", Linha(linhas, "TARIFA PACOTE"));
            Assert.EndsWith("| NaoConciliado", Linha(linhas, "PAGTO FORNECEDOR"));
            // The day's statement 500 - 120 against the bank's 500 - 75.
            Assert.Contains(string.Format("| Saldo do Dia 10/03/2026 |  | {0:N2} |", 380m), linhas.Single(l => l.EndsWith("| S | SaldoDiaDiferente")));
            // Both balances sit on the same line, the single one ending in "| S |
            // SaldoDiaDiferente". Single fails if that line is missing or repeated.
            Assert.Contains(string.Format("| Saldo do Dia 10/03/2026 |  | 0 |  | {0:N2} |", 425m), linhas.Single(l => l.EndsWith("| S | SaldoDiaDiferente")));
        }

        [Fact]
        public void RoyaltiesListaAsVendasComRoyaltiesEOLiquido()
        {
            int codEmpresa;
            using (var db = Abrir())
            {
                var primeira = Nota(db, 9501, "PRODUTOR ROYALTIES");
                codEmpresa = primeira.CodEmpresas;
                // Find returns the tracked nature. This Tipo and the values set on the tracked
                // primeira are saved by the save below, together with the new notes.
                db.Set<TAB_NaturezaOperacao>().Find(primeira.CodNaturezaOperacao).Tipo = true;
                primeira.ValorTotalProduto = 1000m;
                primeira.ValorRoyalties = 30m;
                var segunda = new TAB_Notas { CodEmpresas = codEmpresa, CodClientes = primeira.CodClientes, CodNaturezaOperacao = primeira.CodNaturezaOperacao, NumeroNota = 9502, DataEmissao = new DateTime(2026, 3, 5), Situacao = "N", ValorTotalProduto = 500m, ValorRoyalties = 15m };
                // This note falls inside the period with 800 in products but no royalties, and it
                // must stay out of the report.
                var semRoyalties = new TAB_Notas { CodEmpresas = codEmpresa, CodClientes = primeira.CodClientes, CodNaturezaOperacao = primeira.CodNaturezaOperacao, NumeroNota = 9503, DataEmissao = new DateTime(2026, 3, 6), Situacao = "N", ValorTotalProduto = 800m };
                db.Set<TAB_Notas>().AddRange(new[] { segunda, semRoyalties });
                db.SaveChanges();
                // The items give note 9501 12 + 8 = 20 units and note 9502 10 units.
                db.Set<TAB_NotasItens>().AddRange(new[]
                {
                    new TAB_NotasItens { CodNotas = primeira.Cod, CodProdutos = 1, QuantidadeLiquida = 12 },
                    new TAB_NotasItens { CodNotas = primeira.Cod, CodProdutos = 2, QuantidadeLiquida = 8 },
                    new TAB_NotasItens { CodNotas = segunda.Cod, CodProdutos = 1, QuantidadeLiquida = 10 }
                });
                db.SaveChanges();
            }

            List<string> linhas;
            using (var db = Abrir())
                linhas = Linhas(new Royalties(null, db).GerarBytes(new FiltrosRoyalties { CodEmpresas = codEmpresa, DataInicial = new DateTime(2026, 3, 1), DataFinal = new DateTime(2026, 3, 31), Tipo = TipoEntradaSaida.Saida }));

            // Products less royalties, and the quantity of the note's items.
            Assert.EndsWith(string.Format("| {0} | {1} | {2} | {3}", 30.0000m, 1000.0000m, 970.0000m, 20.0000m), Linha(linhas, "9501"));
            Assert.EndsWith(string.Format("| {0} | {1} | {2} | {3}", 15.0000m, 500.0000m, 485.0000m, 10.0000m), Linha(linhas, "9502"));
            // Linha returns null when no line holds the cell, which is how this note's absence is
            // checked.
            Assert.Null(Linha(linhas, "9503"));
        }

        [Fact]
        public void DemonstrativoRessarcimentoIcmsSTRessarceOSTDaCompraMenosOIcmsProprio()
        {
            int codEmpresa;
            using (var db = Abrir())
            {
                var venda = Nota(db, 9601, "MERCADO CENTRAL");
                codEmpresa = venda.CodEmpresas;
                // The purchase is dated 10/02/2026, outside the March filter, so the report
                // reaches it only through the link row.
                var compra = new TAB_Notas { CodEmpresas = codEmpresa, CodClientes = venda.CodClientes, CodNaturezaOperacao = venda.CodNaturezaOperacao, NumeroNota = 9600, DataEmissao = new DateTime(2026, 2, 10), Situacao = "N" };
                db.Set<TAB_Notas>().Add(compra);
                var produto = new TAB_Produtos { Descricao = "CERVEJA LATA", UnidadeVenda = "CX" };
                db.Set<TAB_Produtos>().Add(produto);
                db.SaveChanges();
                // The purchase: 10 boxes, ICMS base 500 at 12%, ST base 800 at 18%.
                var itemCompra = new TAB_NotasItens { CodNotas = compra.Cod, CodProdutos = produto.Cod, QuantidadeLiquida = 10, ValorTotal = 400m, ValorBase = 500m, PercentualAliquotaICM = "12", BaseCalculoICMSubstituicao = 800m, PercentualSubstituicaoTributaria = 18m };
                // The sale item is 3 boxes for 180 with CFOP 5405, and it is the only item in the
                // period.
                var itemVenda = new TAB_NotasItens { CodNotas = venda.Cod, CodProdutos = produto.Cod, QuantidadeLiquida = 3, ValorTotal = 180m, CFOP = "5405", ItemSequencia = 1 };
                db.Set<TAB_NotasItens>().AddRange(new[] { itemCompra, itemVenda });
                db.SaveChanges();
                // The link row ties the sale item to the purchase item for 3 of its 10 boxes.
                db.Set<TAB_NotasItensRessarcimentoICMSST>().Add(new TAB_NotasItensRessarcimentoICMSST { CodNotas = venda.Cod, CodNotasItensSaida = itemVenda.Cod, CodNotasItensCompra = itemCompra.Cod, Quantidade = 3 });
                db.SaveChanges();
            }

            List<string> linhas;
            using (var db = Abrir())
                linhas = Linhas(new DemonstrativoRessarcimentoIcmsST(null, db).GerarBytes(new FiltrosDemonstrativoRessarcimentoIcmsST
                {
                    CodEmpresas = codEmpresa, Empresa = "MATRIZ", DataInicial = new DateTime(2026, 3, 1), DataFinal = new DateTime(2026, 3, 31), TipoMovimento = TipoMovimento.Saidas
                }));

            // For the 3 boxes linked to the purchase: ST 240 x 18% = 43.20 less the ICMS 150 x 12% = 18.00.
            Assert.Contains(string.Format("| CERVEJA LATA | 5405 | {0} | CX | {1} |", 3.0000m, 180.0000m), Linha(linhas, "9601"));
            // Those 3 boxes take 3/10 of each base: ST 800 becomes 240 and ICMS 500 becomes 150,
            // so 43.20 - 18.00 = 25.20, printed as 25.200.
            Assert.Contains(string.Format("|  | {0} |", 25.200m), Linha(linhas, "9601"));
        }

        [Fact]
        public void ImpressaoApuracaoFechaDebitosCreditosEOSaldoARecolher()
        {
            int codEmpresa;
            using (var db = Abrir())
            {
                // CodigoAjusteApuracaoDebitoFCPICMS equals the first adjustment's code, and that
                // match is what marks that adjustment as FCP.
                var empresa = new TAB_Empresas { Descricao = "FILIAL", RazaoSocial = "AGRO APURACAO LTDA", CNPJ = "11222333000181", InscricaoEstadual = "0960012345", CodigoAjusteApuracaoDebitoFCPICMS = "RS000001" };
                db.Set<TAB_Empresas>().Add(empresa);
                db.SaveChanges();
                codEmpresa = empresa.Cod;
            }
            // Output debits of 1,000 of which 40 are the company's FCP adjustment, input credits of
            // 600 and a previous credit balance of 50.
            var apuracao = new MV_ValoresApuracao
            {
                ValorDebitoSaidas = 1000m, ValorCreditoEntradas = 600m, ValorSaldoCredorAnterior = 50m,
                Ajustes = new List<MV_Ajustes>
                {
                    new MV_Ajustes { Codigo = "RS000001", Descricao = "FCP", Valor = 40m, TipoAjusteApuracao = TipoAjusteApuracao.OutrosDebitos },
                    new MV_Ajustes { Codigo = "RS000002", Descricao = "DIFERENCA DE ALIQUOTA", Valor = 25m, TipoAjusteApuracao = TipoAjusteApuracao.OutrosDebitos },
                    new MV_Ajustes { Codigo = "RS020001", Descricao = "CREDITO PRESUMIDO", Valor = 15m, TipoAjusteApuracao = TipoAjusteApuracao.OutrosCreditos }
                },
                ResumoCFOP = new List<MV_ResumoCFOP>
                {
                    new MV_ResumoCFOP { CFOP = "5102", ValorContabil = 5000m, BaseCalculo = 5000m, ValorImposto = 1000m },
                    new MV_ResumoCFOP { CFOP = "1102", ValorContabil = 3000m, BaseCalculo = 3000m, ValorImposto = 600m }
                },
                DebitoDifal = new List<MV_DebitosDifal> { new MV_DebitosDifal { UFDestino = "SC", ValorDestino = 12m } }
            };

            List<string> linhas;
            using (var db = Abrir())
                linhas = Linhas(new ImpressaoApuracao(null, db).GerarBytes(apuracao, new FiltrosImpressaoApuracao { CodEmpresas = codEmpresa, DataInicial = new DateTime(2026, 3, 1), DataFinal = new DateTime(2026, 3, 31), Pagina = 1 }));

            // Debits 960 (the FCP goes outside the assessment) + 65 of other debits; credits 50 + 600 + 15;
            // 360 to pay; outside the assessment the FCP 40 and the DIFAL 12.
            Assert.Contains(linhas, l => l.StartsWith("960 | 0 | 1025 | 600 | 50 | 615 | 665 | 360 | 360 | 0 | 0 | 52 | 12 |"));
            Assert.Contains("5102 |  | 5000 | 5000 | 1000 | 0 | 0 | Saida", linhas);
            Assert.Contains("1102 |  | 3000 | 3000 | 600 | 0 | 0 | Entrada", linhas);
            Assert.Contains("RS020001 | CREDITO PRESUMIDO | 15 | OutrosCreditos", linhas);
            // The CNPJ is stored as bare digits and printed with dots, a slash and a dash.
            Assert.Contains("CNPJ: 11.222.333/0001-81", linhas);
        }

        /// <summary>
        /// A contract's template data: its attended items are stored with their line totals (2 for
        /// 20.00 and 3 for 60.00), so their average unit value is 80.00 over 5.
        /// </summary>
        [Fact]
        public void ContratoTiraOValorUnitarioMedioDosTotaisDosItensAtendidos()
        {
            int codContrato;
            using (var db = Abrir())
            {
                // The columns the contract's queries read besides the model's.
                db.Database.ExecuteSqlCommand("ALTER TABLE TAB_Contratos ADD DataInicio datetime NULL, DataFim datetime NULL, DataEmissao datetime NULL, Texto nvarchar(max) NULL");
                db.Database.ExecuteSqlCommand("ALTER TABLE TAB_ContratosItensAtendidos ADD NumeroSerie nvarchar(max) NULL, NumeroNota nvarchar(max) NULL, DataNota datetime NULL, Observacoes nvarchar(max) NULL");
                db.Database.ExecuteSqlCommand("ALTER TABLE TAB_Clientes ADD Profissao nvarchar(max) NULL, Nacionalidade nvarchar(max) NULL");
                // The template table is created here because it is not in the constructor's list.
                db.Database.ExecuteSqlCommand("CREATE TABLE TAB_ContratosModelos (Cod int NOT NULL PRIMARY KEY, Texto nvarchar(max) NULL, Formato nvarchar(max) NULL, FormatoImpressao int NULL, Arquivo nvarchar(max) NULL)");
                var nota = Nota(db, 9701, "CONDOMINIO RURAL");
                var produto = new TAB_Produtos { Descricao = "MANUTENCAO PIVO" };
                db.Set<TAB_Produtos>().Add(produto);
                db.SaveChanges();
                // ValorContrato plays no part in the expected unit value.
                var contrato = new TAB_Contratos { CodEmpresas = nota.CodEmpresas, CodClientes = nota.CodClientes, CodProdutos = produto.Cod, ValorContrato = 1000m };
                db.Set<TAB_Contratos>().Add(contrato);
                db.SaveChanges();
                codContrato = contrato.Cod;
                db.Set<TAB_ContratosItensAtendidos>().Add(new TAB_ContratosItensAtendidos { CodContratos = contrato.Cod, CodProdutos = produto.Cod, Quantidade = 2m, Valor = 20m });
                db.Set<TAB_ContratosItensAtendidos>().Add(new TAB_ContratosItensAtendidos { CodContratos = contrato.Cod, CodProdutos = produto.Cod, Quantidade = 3m, Valor = 60m });
                db.SaveChanges();
            }

            using (var db = Abrir())
            {
                var modelos = new Jalritor.ERP.Dominio.Relatorios.ContratosModelos.ContratosModelos(1, db);
                // RetornaDadosContrato is non-public, so it is found by reflection with NonPublic
                // | Instance, invoked with the contract's code, and its result is cast to DataSet.
                var dados = (System.Data.DataSet)modelos.GetType().GetMethod("RetornaDadosContrato", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(modelos, new object[] { codContrato });
                // The quantity is 2 + 3 = 5 and the unit value is (20 + 60) / 5 = 16, both read
                // from the first row of dsContrato.
                Assert.Equal(new object[] { 5m, 16m }, new[] { dados.Tables["dsContrato"].Rows[0]["Quantidade"], dados.Tables["dsContrato"].Rows[0]["ValorUnitario"] });
            }
        }
    }
}
