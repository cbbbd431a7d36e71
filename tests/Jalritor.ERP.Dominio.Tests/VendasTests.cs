/*
 * Computes the taxes of a sale and of saved order items, takes a promotion off a pre-sale item,
 * lists a customer's application sites, and builds the sales panels and one PDF report, all
 * against the shared ERP database of the SqlServerStub fixture. As in the stock tests, the
 * constructor creates the model's tables if they are missing and seeds a permission row and a
 * configuration row. It also creates V_Notas as a plain table, so the panel tests can insert sales
 * rows directly with the Venda helper. Each test seeds through one context, runs the operation
 * through a second, and checks either the returned objects or rows read back through a third. The
 * last test uses ContextoSemServidor contexts, with no database behind them, to check what the tax
 * calculators leave behind on the context.
 */
using System.Collections.Generic;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.Linq;
using System.Text.RegularExpressions;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.LocaisAplicacao;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPromocoes;
using Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas;
using Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Empresas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using SqlServer.Tests;
using static Evvavex.RegrasPromocoes.Util.Enumerados;
using Xunit;
using ItemVenda = Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.Entidades.ItemVenda;
using Venda = Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.Entidades.Venda;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The sales jobs on the SQL Server stand-in: the taxes of a sale computed from the company,
    /// customer, product and ICMS rules of the database, a pre-sale item's promotion taken off, a
    /// customer's application sites,
    /// and the sales panel built from its filter over the database's sales view (V_Notas, a table
    /// here).
    /// </summary>
    public class VendasTests : IClassFixture<SqlServerStub>
    {
        /// <summary>
        /// Shared by all tests of the class; ConnectionString() points at the server and
        /// ConnectionString("ERP") at the test database.
        /// </summary>
        private readonly SqlServerStub _servidor;

        /// <summary>
        /// Runs before each test, since xUnit builds a new instance per test, so each step checks
        /// whether its work is already done.
        /// </summary>
        public VendasTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            // Connects without a database name so that ERP can be created when it does not exist
            // yet.
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                // Only these tables get created; any table the tax, promotion or panel code reads
                // has to be in this list.
                CriarTabelas(db, "TAB_ConfiguradorGeral", "TAB_ConfiguradorGeralNCMFundoReformaRS", "TAB_ConfiguradorNumeracoes", "TAB_ConfiguracaoFCP",
                    "TAB_Empresas", "TAB_Cidades", "TAB_Clientes", "TAB_ClientesAtividadeFiscal", "TAB_ClientesInscricoes", "TAB_NaturezaOperacao",
                    "TAB_Produtos", "TAB_NCM", "TAB_ProdutosEstoque", "TAB_ProdutosCodigosBeneficioFiscal", "TAB_ProdutosICMS", "TAB_ICMMensagem", "TAB_ICMFora",
                    "TAB_RegrasICMS", "TAB_RegrasICMSEmpresas", "TAB_RegrasICMSNaturezaOperacao", "TAB_RegrasICMSClientes", "TAB_RegrasICMSProdutosCategoriaFiscal", "TAB_RegrasICMSNCM",
                    "TAB_RegrasPisCofins", "TAB_RegrasPisCofinsEmpresas", "TAB_RegrasPisCofinsNaturezaOperacao", "TAB_RegrasPisCofinsProdutosCategoriaFiscal", "TAB_RegrasPisCofinsNCM",
                    "TAB_RegrasPisCofinsRetencao", "TAB_ProdutosMarcas", "TAB_Funcionarios", "TAB_UsuariosPermissoes",
                    "TAB_ProdutosGrupos", "TAB_PreVendaItens", "TAB_PreVendaInteracoes", "TAB_PedidosItens", "TAB_OrdensServicosNewProdutos", "TAB_RegrasPromocoes", "TAB_RegrasPromocoesEmpresas",
                    "TAB_ClientesLocaisAplicacao", "TAB_PedidosItensLote", "TAB_Telefones", "TAB_Notas", "TAB_NotasItens", "TAB_ClientesAtividades");
                // The sales view of the database, with the columns the sales panel reads.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('V_Notas') IS NULL CREATE TABLE V_Notas (CodNotasItens int IDENTITY(1,1) PRIMARY KEY, CodEmpresas int NOT NULL, Empresa varchar(60) NULL, CodClientes int NOT NULL, Cliente varchar(60) NULL, CodProdutos int NOT NULL, CodCidades int NOT NULL, CodVendedor int NULL, CodVendedorAuxiliar int NULL, CodCulturas int NULL, CodProdutosKitPai int NULL, Produto varchar(60) NULL, DataEmissao datetime NOT NULL, Tipo bit NOT NULL, VendaMercadorias bit NOT NULL, PrestacaoServicos bit NOT NULL, DevolucaoNotaOrigem bit NOT NULL, QuantidadeLiquida decimal(19,4) NOT NULL, PesoBrutoProduto decimal(19,4) NOT NULL, PesoLiquidoProduto decimal(19,4) NOT NULL, Valor decimal(19,2) NOT NULL, ValorDevolucao decimal(19,2) NOT NULL, ValorTotalDescontoFinanceiro decimal(19,2) NULL, CustoMedio decimal(19,2) NOT NULL, CustoMedioDevolucao decimal(19,2) NOT NULL, ValorMedioComercial decimal(19,2) NOT NULL, ValorMedioComercialDevolucao decimal(19,2) NOT NULL)");
                // User 1, the user every context below runs as, is allowed to see records of all
                // employees.
                if (!db.Set<TAB_UsuariosPermissoes>().Any(p => p.CodUsuarios == 1))
                {
                    db.Set<TAB_UsuariosPermissoes>().Add(new TAB_UsuariosPermissoes { CodUsuarios = 1, PermiteVisualizarRegistrosFuncionarios = PermiteVisualizarRegistrosFuncionarios.DeTodosFuncionarios });
                    db.SaveChanges();
                }
                // Seeded only when no configuration row exists yet, with the general discount not
                // held back on promotion items.
                if (!db.Set<TAB_ConfiguradorGeral>().Any())
                {
                    db.Set<TAB_ConfiguradorGeral>().Add(new TAB_ConfiguradorGeral { NaoConcederDescontoGeralItensPromocao = 0 });
                    db.SaveChanges();
                }
            }
        }

        /// <summary>
        /// Every context carries user 1 of company 1 both as the active user and as the session
        /// user, with customer code 1 in the session.
        /// </summary>
        private DataBaseEntities Abrir()
        {
            var db = new DataBaseEntities(_servidor.ConnectionString("ERP"));
            db.UsuarioAtivo = new TAB_Usuarios { Cod = 1, CodEmpresas = 1 };
            db.SessionUser = new SessionUser { Cod = 1, CodEmpresa = 1, CodigoCliente = 1 };
            return db;
        }

        /// <summary>
        /// Creates the tables as the model describes them (the CREATE TABLE statements of the
        /// model's own script), leaving out the keys between tables.
        /// </summary>
        private static void CriarTabelas(DataBaseEntities db, params string[] tabelas)
        {
            // EF's script for the whole model; each table's statement is cut out of it below.
            string script = ((IObjectContextAdapter)db).ObjectContext.CreateDatabaseScript();
            foreach (string tabela in tabelas)
            {
                // The lazy match ends at the first ");" after the header, so only that table's own
                // statement is taken.
                var criar = Regex.Match(script, @"create table \[dbo\]\.\[" + tabela + @"\] \([\s\S]*?\);", RegexOptions.IgnoreCase);
                // The failure message names the table that the model's script lacks.
                Assert.True(criar.Success, tabela);
                // The OBJECT_ID guard keeps repeated runs from failing on tables that already
                // exist; the semicolon is trimmed so the statement can run as the IF's body.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + tabela + "') IS NULL " + criar.Value.TrimEnd(';'));
            }
        }

        /// <summary>
        /// Company and customer in the same state, an operation type of sale, and one product
        /// whose own ICMS inside the state is 17 %. Returns the codes (company, customer,
        /// operation type, product).
        /// </summary>
        private static int[] CadastrosDaVenda(DataBaseEntities db)
        {
            // Company and customer share this city, which makes the sale one inside the state.
            var cidade = new TAB_Cidades { Descricao = "PASSO FUNDO", Estado = "RS", CodCidadeIBGE = 4314100 };
            db.Set<TAB_Cidades>().Add(cidade);
            // Saved first so the city's generated Cod exists before the company and customer refer
            // to it.
            db.SaveChanges();
            var empresa = new TAB_Empresas { Descricao = "AGRO LTDA", CodCidades = cidade.Cod, CRT = 3 };
            db.Set<TAB_Empresas>().Add(empresa);
            var cliente = new TAB_Clientes { Descricao = "COOPERATIVA", TipoPessoa = true, CodCidades = cidade.Cod, InscricaoEstadual = "0910000018", ContribuinteICMS = 1 };
            db.Set<TAB_Clientes>().Add(cliente);
            // Every stock-type field is filled in, the first with "-" and the rest empty.
            var natureza = new TAB_NaturezaOperacao { Descricao = "VENDA", Tipo = true, VendaMercadorias = true, CFOPDentro = "5102", CFOPFora = "6102", CSTDentro = "00", CSTFora = "00", CSOSNDentro = "0", CSOSNFora = "0", CSTPis = "01", CSTCofins = "01", CSTIPI = "53", Serie = "1", CodTipoCreditoPisCofins = "0", CodigoContribuicaoSocial = "0",
                TipoEstoque1 = "-", TipoEstoque2 = "", TipoEstoque3 = "", TipoEstoque4 = "", TipoEstoque5 = "", TipoEstoque6 = "", TipoEstoque7 = "", TipoEstoque8 = "",
                TipoEstoque9 = "", TipoEstoque10 = "", TipoEstoque11 = "", TipoEstoque12 = "", TipoEstoque13 = "", TipoEstoque14 = "", TipoEstoque15 = "" };
            db.Set<TAB_NaturezaOperacao>().Add(natureza);
            var produto = new TAB_Produtos { Descricao = "ADUBO 20KG", NCM = "31052000", CEST = "", Origem = 0 };
            db.Set<TAB_Produtos>().Add(produto);
            // Generates the codes of company, customer, operation type and product, which the rows
            // below need.
            db.SaveChanges();
            // Numbering for series 1, model 55 of the company.
            db.Set<TAB_ConfiguradorNumeracoes>().Add(new TAB_ConfiguradorNumeracoes { CodEmpresas = empresa.Cod, Serie = "1", Modelo = "55", Numero = 10 });
            // The product's own ICMS rule at 17 % on a full base, used when no ICMS rule of the
            // database applies.
            db.Set<TAB_ProdutosICMS>().Add(new TAB_ProdutosICMS { CodProdutos = produto.Cod, Estado = "I", CST = "00", Base = 100m, Aliquota = 17m });
            db.SaveChanges();
            return new[] { empresa.Cod, cliente.Cod, natureza.Cod, produto.Cod };
        }

        /// <summary>
        /// Adds an active ICMS rule with a fixed code, on a full base at the given rate, that
        /// applies only to company codEmpresa.
        /// </summary>
        private static void RegraICMS(DataBaseEntities db, int cod, decimal aliquota, int codEmpresa)
        {
            db.Set<TAB_RegrasICMS>().Add(new TAB_RegrasICMS { Cod = cod, Descricao = "Regra_" + cod, Ativo = true, CST = "00", Base = 100m, Aliquota = aliquota, Regiao = "I", PrecoAbaixoPauta = false });
            db.Set<TAB_RegrasICMSEmpresas>().Add(new TAB_RegrasICMSEmpresas { CodRegrasICMS = cod, CodEmpresas = codEmpresa });
            db.SaveChanges();
        }

        [Fact]
        public void ImpostosDaVendaSeguemARegraDaEmpresaERateiamODescontoGeral()
        {
            int[] cods;
            using (var db = Abrir())
            {
                // Clears the rules left by earlier tests so the fixed codes 501 and 502 can be
                // used again and only these two rules exist.
                db.Database.ExecuteSqlCommand("DELETE FROM TAB_RegrasICMS; DELETE FROM TAB_RegrasICMSEmpresas");
                cods = CadastrosDaVenda(db);
                // A rule of this company at 12 % and one of another company at 7 %.
                RegraICMS(db, 501, 12m, cods[0]);
                // cods[0] + 1000 is not the selling company, so this 7 % rule must not be picked.
                RegraICMS(db, 502, 7m, cods[0] + 1000);
            }

            List<Jalritor.Impostos.Impostos.ProdutoImposto> impostos;
            using (var db = Abrir())
            {
                // Items of 2 × 50 = 100 and 1 × 50 = 50 under the operation type created above.
                var venda = new Venda
                {
                    CodEmpresas = cods[0], CodClientes = cods[1], CodNaturezaOperacao = cods[2],
                    // 15.00 of discount over items of 100.00 and 50.00: 10.00 and 5.00.
                    valorDescontoGlobal = 15m,
                    ItensVenda = new List<ItemVenda>
                    {
                        new ItemVenda { CodChave = 1, CodEmpresa = cods[0], CodProduto = cods[3], QuantidadeLiquida = 2m, ValorUnitario = 50m },
                        new ItemVenda { CodChave = 2, CodEmpresa = cods[0], CodProduto = cods[3], QuantidadeLiquida = 1m, ValorUnitario = 50m },
                    }
                };
                // Returns one tax result per item, matched back to its item by CodChave.
                impostos = new CalculoImpostos(db).CalcularImpostos(venda);
            }

            Assert.Equal(2, impostos.Count);
            var primeiro = impostos.Single(x => x.CodChave == 1);
            var segundo = impostos.Single(x => x.CodChave == 2);
            // The 15 of discount is split in proportion to the items' values: 100 / 150 × 15 = 10
            // and 50 / 150 × 15 = 5.
            Assert.Equal(10m, primeiro.ValorDesconto);
            Assert.Equal(5m, segundo.ValorDesconto);
            // The company's own 12 % rule wins over the product's 17 % and over the 7 % rule of
            // the other company.
            Assert.Equal(12m, primeiro.AliquotaICMS);
            // The base is the item's value less its discount share: 100 − 10 = 90, and 12 % of 90
            // = 10.80.
            Assert.Equal(90m, primeiro.BaseCalculoICMS);
            Assert.Equal(10.80m, primeiro.ValorICMS);
            // The second item: 50 − 5 = 45, and 12 % of 45 = 5.40.
            Assert.Equal(5.40m, segundo.ValorICMS);
            // Company and customer share a state, so the in-state CFOP of the operation type is
            // used.
            Assert.Equal("5102", primeiro.CFOP);
        }

        [Fact]
        public void VendaSemNaturezaDeOperacaoNaoCalcula()
        {
            using (var db = Abrir())
            {
                // The sale has no operation type, and the calculation must refuse it before
                // computing anything.
                var venda = new Venda { CodEmpresas = 1, CodClientes = 1, ItensVenda = new List<ItemVenda> { new ItemVenda { CodEmpresa = 1, CodProduto = 1, QuantidadeLiquida = 1m, ValorUnitario = 10m } } };
                var erro = Assert.Throws<RegraDeNegocioException>(() => new CalculoImpostos(db).CalcularImpostos(venda));
                Assert.Contains("Natureza de operação", erro.Message);
            }
        }
    
        /// <summary>
        /// Inserts one row into V_Notas. A return is stored with Tipo false and its value in
        /// ValorDevolucao, while a sale has Tipo true and its value in Valor. The quantity is
        /// always 1, the costs are 0, and the date string is read as dd/mm/yyyy (style 103).
        /// </summary>
        private static void Venda(DataBaseEntities db, int codEmpresa, string empresa, int codCliente, int codProduto, int codCidade, string data, decimal valor, bool devolucao = false, bool vendaMercadorias = true)
        {
            db.Database.ExecuteSqlCommand("INSERT INTO V_Notas (CodEmpresas, Empresa, CodClientes, CodProdutos, CodCidades, DataEmissao, Tipo, VendaMercadorias, PrestacaoServicos, DevolucaoNotaOrigem, QuantidadeLiquida, PesoBrutoProduto, PesoLiquidoProduto, Valor, ValorDevolucao, CustoMedio, CustoMedioDevolucao, ValorMedioComercial, ValorMedioComercialDevolucao) " +
                "VALUES (@p0, @p1, @p2, @p3, @p4, CONVERT(datetime, @p5, 103), @p6, @p7, 0, @p8, 1, 0, 0, @p9, @p10, 0, 0, 0, 0)",
                codEmpresa, empresa, codCliente, codProduto, codCidade, data, !devolucao, vendaMercadorias, devolucao, devolucao ? 0m : valor, devolucao ? valor : 0m);
        }

        [Fact]
        public void PainelDeVendasPorEmpresaSomaOsMesesDoPeriodoMenosAsDevolucoes()
        {
            int codCidade, codCliente, codProduto;
            using (var db = Abrir())
            {
                // V_Notas rows are not tied to any test's codes, so each panel test empties it
                // first.
                db.Database.ExecuteSqlCommand("DELETE FROM V_Notas");
                var cidade = new TAB_Cidades { Descricao = "CRUZ ALTA", Estado = "RS" };
                db.Set<TAB_Cidades>().Add(cidade);
                db.SaveChanges();
                var cliente = new TAB_Clientes { Descricao = "FAZENDA BOA VISTA", TipoPessoa = false, CodCidades = cidade.Cod };
                db.Set<TAB_Clientes>().Add(cliente);
                var produto = new TAB_Produtos { Descricao = "SEMENTE DE SOJA" };
                db.Set<TAB_Produtos>().Add(produto);
                db.SaveChanges();
                codCidade = cidade.Cod; codCliente = cliente.Cod; codProduto = produto.Cod;

                // Company 71 sells 300 in January, and 500 in February less a 100 return.
                Venda(db, 71, "MATRIZ", codCliente, codProduto, codCidade, "10/01/2024", 300m);
                Venda(db, 71, "MATRIZ", codCliente, codProduto, codCidade, "20/02/2024", 500m);
                Venda(db, 71, "MATRIZ", codCliente, codProduto, codCidade, "21/02/2024", 100m, devolucao: true);
                // Company 72 sells 200 in February.
                Venda(db, 72, "FILIAL", codCliente, codProduto, codCidade, "15/02/2024", 200m);
                // Out of the period, of a company not chosen, and not a sale: none counts.
                Venda(db, 71, "MATRIZ", codCliente, codProduto, codCidade, "01/03/2024", 999m);
                // Company 73 is not in the filter's company list.
                Venda(db, 73, "OUTRA", codCliente, codProduto, codCidade, "15/01/2024", 999m);
                // This row is not a sale of goods, so it must be left out.
                Venda(db, 72, "FILIAL", codCliente, codProduto, codCidade, "16/02/2024", 999m, vendaMercadorias: false);
            }

            MV_PainelVendas painel;
            using (var db = Abrir())
            {
                // Monthly columns by company and by value over January and February, with returns
                // taken off.
                var filtros = new MV_FiltrosConsultas
                {
                    PainelTela = Enumerados.PainelTela.Empresas,
                    Agrupamento = Enumerados.Agrupamento.Mensal,
                    AnaliseProdutos = Enumerados.AnaliseProdutos.Valor,
                    DataInicial = "01/01/2024",
                    DataFinal = "29/02/2024",
                    CodEmpresas = "71,72",
                    ConsiderarDevolucoes = true
                };
                painel = new Empresas(db).CarregaDados(filtros);
            }

            // One line per company, in order MATRIZ then FILIAL; company 73 and the excluded rows
            // add no line.
            Assert.Equal(2, painel.DadosPainel.Count);
            var matriz = painel.DadosPainel[0];
            Assert.Equal("MATRIZ", matriz.Descricao);
            // P0 and P1 are the period's two months: January 300, and February 500 − 100 = 400,
            // for a total of 700.
            Assert.Equal(300m, matriz.P0);
            Assert.Equal(400m, matriz.P1);
            Assert.Equal(700m, matriz.Total);
            var filial = painel.DadosPainel[1];
            Assert.Equal("FILIAL", filial.Descricao);
            // FILIAL sold nothing in January and 200 in February.
            Assert.Equal(0m, filial.P0);
            Assert.Equal(200m, filial.P1);
            // 700 + 200 = 900 in all; MATRIZ's share is 700 / 900 = 77.78 %.
            Assert.Equal(900m, painel.FaturamentoTotal);
            Assert.Equal(77.78m, matriz.Perc);
            // One heading per month of the period.
            Assert.Equal(2, painel.CabecalhoTextos.Count);
        }

        [Fact]
        public void PainelDeVendasPorClienteImprimeOsMesesDeCadaCliente()
        {
            int codCidade, codCliente, codOutro, codProduto;
            using (var db = Abrir())
            {
                db.Database.ExecuteSqlCommand("DELETE FROM V_Notas");
                var cidade = new TAB_Cidades { Descricao = "IJUI", Estado = "RS" };
                db.Set<TAB_Cidades>().Add(cidade);
                db.SaveChanges();
                var cliente = new TAB_Clientes { Descricao = "GRANJA SAO PEDRO", TipoPessoa = false, CodCidades = cidade.Cod };
                var outro = new TAB_Clientes { Descricao = "AGRICOLA OESTE", TipoPessoa = false, CodCidades = cidade.Cod };
                db.Set<TAB_Clientes>().AddRange(new[] { cliente, outro });
                var produto = new TAB_Produtos { Descricao = "CALCARIO" };
                db.Set<TAB_Produtos>().Add(produto);
                db.SaveChanges();
                codCidade = cidade.Cod; codCliente = cliente.Cod; codOutro = outro.Cod; codProduto = produto.Cod;

                // GRANJA SAO PEDRO buys 300 in January, and 500 in February less a 100 return.
                Venda(db, 71, "MATRIZ", codCliente, codProduto, codCidade, "10/01/2024", 300m);
                Venda(db, 71, "MATRIZ", codCliente, codProduto, codCidade, "20/02/2024", 500m);
                Venda(db, 71, "MATRIZ", codCliente, codProduto, codCidade, "21/02/2024", 100m, devolucao: true);
                // AGRICOLA OESTE buys 200 in February and 999 in March, which falls outside the
                // period.
                Venda(db, 71, "MATRIZ", codOutro, codProduto, codCidade, "15/02/2024", 200m);
                Venda(db, 71, "MATRIZ", codOutro, codProduto, codCidade, "01/03/2024", 999m);
                // The Venda helper leaves the customer name empty, and the report shows names, so
                // they are copied in from TAB_Clientes.
                db.Database.ExecuteSqlCommand("UPDATE V_Notas SET Cliente = (SELECT Descricao FROM TAB_Clientes WHERE TAB_Clientes.Cod = V_Notas.CodClientes)");
            }

            // Keeps the current configuration as an action that restores it, called in the finally
            // block below.
            var configuracao = RequisicaoWeb.GuardaConfiguracao();
            // Sets up a web request with a session, where the report generator puts its output.
            var sessao = RequisicaoWeb.AbrirComSessao("vendas", "Relatorio.aspx");
            string relatorio;
            try
            {
                using (var db = Abrir())
                {
                    // The report generator needs a panel that sits inside a page.
                    var pagina = new System.Web.UI.Page();
                    var painel = new System.Web.UI.UpdatePanel();
                    pagina.Controls.Add(painel);
                    new Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Clientes.Clientes(painel, db).GerarImpressao(new MV_FiltrosConsultas
                    {
                        PainelTela = Enumerados.PainelTela.Clientes,
                        NivelGrid = (int)Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Clientes.Enumerados.NivelGrid.Clientes,
                        Agrupamento = Enumerados.Agrupamento.Mensal,
                        AnaliseProdutos = Enumerados.AnaliseProdutos.Valor,
                        DataInicial = "01/01/2024",
                        DataFinal = "29/02/2024",
                        CodEmpresas = "71",
                        ConsiderarDevolucoes = true
                    });
                }
                // The PDF is the only MemoryStream among the session's values; it is decoded as
                // ISO-8859-1 so its text lines can be searched.
                relatorio = System.Text.Encoding.GetEncoding("ISO-8859-1").GetString(Enumerable.Range(0, sessao.Count).Select(i => sessao[i]).OfType<System.IO.MemoryStream>().Single().ToArray());
            }
            finally
            {
                // Clears the request context so later tests in the same process do not see this
                // one.
                System.Web.HttpContext.Current = null;
                configuracao();
            }
            // A line per customer and month of the PDF: January 300, February 500 less the 100 returned;
            // the other customer's 200 of February; March's sale is out of the period.
            Assert.Contains(string.Format("GRANJA SAO PEDRO |  | 01/01/1900 | Jan/24 | {0:N2} | 100% | {1:N1}%", 300m, 77.8m), relatorio);
            Assert.Contains(string.Format("GRANJA SAO PEDRO |  | 01/01/1900 | Fev/24 | {0:N2} | 100% | {1:N1}%", 400m, 77.8m), relatorio);
            // 200 / 900 = 22.2 %.
            Assert.Contains(string.Format("AGRICOLA OESTE |  | 01/01/1900 | Fev/24 | {0:N2} | 100% | {1:N1}%", 200m, 22.2m), relatorio);
            Assert.DoesNotContain("Mar/24", relatorio);
        }

        /// <summary>
        /// A customer who bought in January and not in February: the city and activity panels over
        /// both months give the margin and markup of the whole line, not of its last month.
        /// </summary>
        [Fact]
        public void PainelDeVendasPorCidadeEAtividadeTiramMargemEMarkupDeTodosOsMeses()
        {
            int codCliente;
            using (var db = Abrir())
            {
                // Only the one January sale below exists for this test.
                db.Database.ExecuteSqlCommand("DELETE FROM V_Notas");
                var cidade = new TAB_Cidades { Descricao = "SANTO ANGELO", Estado = "RS" };
                db.Set<TAB_Cidades>().Add(cidade);
                db.SaveChanges();
                var cliente = new TAB_Clientes { Descricao = "SITIO DAS PEDRAS", TipoPessoa = false, CodCidades = cidade.Cod };
                db.Set<TAB_Clientes>().Add(cliente);
                var produto = new TAB_Produtos { Descricao = "UREIA" };
                db.Set<TAB_Produtos>().Add(produto);
                db.SaveChanges();
                codCliente = cliente.Cod;
                Venda(db, 71, "MATRIZ", cliente.Cod, produto.Cod, cidade.Cod, "10/01/2024", 1000m);
                // A cost of 600 on the 1,000 sale, with names filled in for the panels to show.
                db.Database.ExecuteSqlCommand("UPDATE V_Notas SET CustoMedio = 600, Cliente = 'SITIO DAS PEDRAS', Produto = 'UREIA'");
            }

            // Both panels use the same filter: a January–February period, the note's average cost,
            // and company 71.
            var filtros = new MV_FiltrosConsultas { Agrupamento = Enumerados.Agrupamento.Mensal, AnaliseProdutos = Enumerados.AnaliseProdutos.Valor, TipoCusto = Enumerados.TipoCusto.CustoMedioNota,
                DataInicial = "01/01/2024", DataFinal = "29/02/2024", CodEmpresas = "71", ConsiderarDevolucoes = true };
            var linhas = new List<MV_DadosPainel>();
            using (var db = Abrir())
            {
                filtros.PainelTela = Enumerados.PainelTela.Cidades;
                filtros.NivelGrid = (int)Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Cidades.Enumerados.NivelGrid.Clientes;
                // Cities panel at the customer level; Assert.Single requires exactly one line.
                linhas.Add(Assert.Single(new Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Cidades.Cidades(db).CarregaDados(filtros).DadosPainel));
                filtros.PainelTela = Enumerados.PainelTela.Atividades;
                filtros.NivelGrid = (int)Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Atividades.Enumerados.NivelGrid.Produtos;
                // At the products level the activities panel is narrowed to this customer.
                filtros.CodigoAgrupamento = codCliente.ToString();
                linhas.Add(Assert.Single(new Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Atividades.Atividades(db).CarregaDados(filtros).DadosPainel));
            }
            // January's 1,000 sold at a cost of 600.
            Assert.All(linhas, l => Assert.Equal((40m, 66.67m), (l.Margem, l.MRK)));
        }

        [Fact]
        public void PainelDeVendasSemPeriodoERecusado()
        {
            using (var db = Abrir())
            {
                // Only the start date is given; with no end date the panel is refused before any
                // query.
                var erro = Assert.Throws<RegraDeNegocioException>(() => new Empresas(db).CarregaDados(new MV_FiltrosConsultas { PainelTela = Enumerados.PainelTela.Empresas, DataInicial = "01/01/2024" }));
                Assert.Contains("Período", erro.Message);
            }
        }
    
        [Fact]
        public void PromocaoRetiradaDoItemDaPreVendaVoltaAoPrecoERegistraAInteracao()
        {
            // Random pre-sale code, since the rules run over every item of one pre-sale in the
            // shared database.
            int codPreVenda = new System.Random().Next(1000, 1000000);
            int codItem, codRegra;
            using (var db = Abrir())
            {
                var grupo = new TAB_ProdutosGrupos { Descricao = "FERTILIZANTES" };
                db.Set<TAB_ProdutosGrupos>().Add(grupo);
                db.SaveChanges();
                var produto = new TAB_Produtos { Descricao = "UREIA 50KG", CodProdutosGrupos = grupo.Cod };
                db.Set<TAB_Produtos>().Add(produto);
                db.SaveChanges();
                var regra = new TAB_RegrasPromocoes { Ativo = true, CodProdutos = produto.Cod, DataInicial = System.DateTime.Today.AddDays(-1), DataFinal = System.DateTime.Today.AddDays(1), QuantidadeMinima = 1, PercentualDescontoUnitario = 10m };
                db.Set<TAB_RegrasPromocoes>().Add(regra);
                // Three units at 50, for a total of 150 before the promotion.
                var item = new TAB_PreVendaItens { CodPreVenda = codPreVenda, CodProdutos = produto.Cod, Quantidade = 3m, Preco = 50m, Total = 150m };
                db.Set<TAB_PreVendaItens>().Add(item);
                db.SaveChanges();
                codItem = item.Cod;
                codRegra = regra.Cod;
            }

            using (var db = Abrir())
                new RegrasPromocoesPreVenda(db, true).AplicarRegras(ValidarQuantidadeItens.Validar, 1, System.DateTime.Today, codPreVenda);
            using (var db = Abrir())
            {
                var promovido = db.Set<TAB_PreVendaItens>().Single(i => i.Cod == codItem);
                Assert.Equal(codRegra, promovido.CodRegrasPromocoes);
                // 10 % off: 3 × 45 = 135, with the rule recorded on the item.
                Assert.Equal(135m, promovido.Total);
            }

            using (var db = Abrir())
                new RegrasPromocoesPreVenda(db, true).RemoveRegrasPromocoes(codItem, 1, codPreVenda, 2, System.DateTime.Today);

            using (var db = Abrir())
            {
                var item = db.Set<TAB_PreVendaItens>().Single(i => i.Cod == codItem);
                // The rule is removed, the item is marked so the rules skip it from now on, and
                // the total goes back to 3 × 50 = 150.
                Assert.Null(item.CodRegrasPromocoes);
                Assert.True(item.NaoValidarRegraPromocao);
                Assert.Equal(150m, item.Total);
                // Exactly one interaction is logged for the pre-sale, naming the rule code that
                // was removed.
                var interacao = db.Set<TAB_PreVendaInteracoes>().Single(i => i.CodPreVenda == codPreVenda);
                Assert.Equal(2, interacao.Status);
                Assert.Contains("Removida Regra de Promoção [" + codRegra + "]", interacao.Texto);
            }
        }
    
        [Fact]
        public void LocaisDeAplicacaoDoClienteComAInscricaoEAsCoordenadasGuardadas()
        {
            int codCliente;
            using (var db = Abrir())
            {
                // The customer's own coordinates are stored on the customer row.
                var cliente = new TAB_Clientes { Descricao = "SITIO SAO JOSE", TipoPessoa = false, Latitude = -28.6392m, Longitude = -53.6061m };
                db.Set<TAB_Clientes>().Add(cliente);
                db.SaveChanges();
                codCliente = cliente.Cod;
                var inscricao = new TAB_ClientesInscricoes { CodClientes = codCliente, Inscricao = "1230045678" };
                db.Set<TAB_ClientesInscricoes>().Add(inscricao);
                db.SaveChanges();
                db.Set<TAB_ClientesLocaisAplicacao>().Add(new TAB_ClientesLocaisAplicacao { CodClientes = codCliente, Descricao = "TALHAO NORTE", CodClientesInscricoes = inscricao.Cod });
                db.Set<TAB_ClientesLocaisAplicacao>().Add(new TAB_ClientesLocaisAplicacao { CodClientes = codCliente, Descricao = "LAVOURA SUL" });
                // A site of another customer code, which must not appear in this customer's list.
                db.Set<TAB_ClientesLocaisAplicacao>().Add(new TAB_ClientesLocaisAplicacao { CodClientes = codCliente + 1, Descricao = "DE OUTRO CLIENTE" });
                db.SaveChanges();
            }

            using (var db = Abrir())
            {
                var consulta = new ConsultarLocaisAplicacao(db);
                // Sorted by description ascending, so LAVOURA SUL comes before TALHAO NORTE.
                var locais = consulta.Consultar(codCliente, "Descricao", System.Web.UI.WebControls.SortDirection.Ascending).ToList();
                Assert.Equal(new[] { "LAVOURA SUL", "TALHAO NORTE" }, locais.Select(l => l.Descricao).ToArray());
                // A site with no registration gets an empty string, not null.
                Assert.Equal("", locais[0].Inscricao);
                Assert.Equal("1230045678", locais[1].Inscricao);

                // Without a registration the customer's stored coordinates are used, no lookup.
                var coordenadas = consulta.RetornaCoordenadas(codCliente);
                Assert.Equal(-28.6392m, coordenadas.Latitude);
                Assert.Equal(-53.6061m, coordenadas.Longitude);
            }
        }
    
        [Fact]
        public void ImpostosDoPedidoGravadosNosItens()
        {
            int[] cods;
            int codPedido = new System.Random().Next(1000, 1000000), codItem;
            using (var db = Abrir())
            {
                // Removes every ICMS rule so the product's own 17 % applies.
                db.Database.ExecuteSqlCommand("DELETE FROM TAB_RegrasICMS; DELETE FROM TAB_RegrasICMSEmpresas");
                cods = CadastrosDaVenda(db);
                var grupo = new TAB_ProdutosGrupos { Descricao = "ADUBOS", Familia = "00" };
                db.Set<TAB_ProdutosGrupos>().Add(grupo);
                db.SaveChanges();
                // Set by plain SQL on the product already saved by CadastrosDaVenda, giving it a
                // group with family "00".
                db.Database.ExecuteSqlCommand("UPDATE TAB_Produtos SET CodProdutosGrupos = @p0 WHERE Cod = @p1", grupo.Cod, cods[3]);
                // Four units at 25 for a total of 100, with no discount.
                var item = new TAB_PedidosItens { CodPedidos = codPedido, CodProdutos = cods[3], Quantidade = 4m, ValorUnidade = 25m, ValorTotal = 100m, Item = 1 };
                db.Set<TAB_PedidosItens>().Add(item);
                db.SaveChanges();
                codItem = item.Cod;
            }

            using (var db = Abrir())
            {
                // No ICMS rule: the product's own ICMS inside the state (17 %) applies.
                new CalculoImpostosPedido(db, cods[0], cods[1], 0, cods[2], 0m, 0m, 0m).CalcularImpostos(codPedido);
                db.SaveChanges();
            }

            using (var db = Abrir())
            {
                var item = db.Set<TAB_PedidosItens>().Single(i => i.Cod == codItem);
                // 17 % of the full 100 base gives 17, with the in-state CFOP.
                Assert.Equal(17m, item.AliquotaICMS);
                Assert.Equal(100m, item.ValorBaseCalculoICMS);
                Assert.Equal(17m, item.ValorICMS);
                Assert.Equal("5102", item.CFOP);
            }
        }

        /// <summary>
        /// A tax calculation that computes nothing (no customer) or fails (the order's items cannot
        /// be read) leaves the shared context detecting changes, so a later edit is saved.
        /// </summary>
        [Fact]
        public void CalculoDeImpostosSemClienteOuComFalhaDeixaOContextoDetectandoMudancas()
        {
            using (var db = ContextoSemServidor.Abrir())
            {
                // Customer 0 leaves nothing to compute, and the call returns without an error.
                new CalculoImpostosPreVenda(db, 1, 0, 0, 1, 0m, 0m).CalcularImpostos(5);
                var item = new TAB_PreVendaItens { Cod = 9, Quantidade = 1m };
                // The entity is a plain object attached as unchanged, so its new quantity is seen
                // only if change detection still runs, which HasChanges shows.
                db.Set<TAB_PreVendaItens>().Attach(item);
                item.Quantidade = 2m;
                Assert.True(db.ChangeTracker.HasChanges());
            }

            using (var db = ContextoSemServidor.Abrir())
            {
                // With no server behind the context, reading the order's items throws; whatever
                // exception it is, the context must stay usable.
                Assert.ThrowsAny<System.Exception>(() => new CalculoImpostosPedido(db, 1, 1, 0, 1, 0m, 0m, 0m).CalcularImpostos(5));
                var item = new TAB_PedidosItens { Cod = 9, Quantidade = 1m };
                // Same check after the failure: the edit is detected as a change.
                db.Set<TAB_PedidosItens>().Attach(item);
                item.Quantidade = 2m;
                Assert.True(db.ChangeTracker.HasChanges());
            }
        }
    }
}
