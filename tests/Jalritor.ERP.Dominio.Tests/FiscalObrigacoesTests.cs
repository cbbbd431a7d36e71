/*
 * Tests that run the ERP's fiscal obligation code against a real database on the SQL Server
 * fixture. The class fixture shares one server across every test, and the constructor runs before
 * each test; it creates the ERP database and its tables only when they are missing. Because tables
 * and rows outlive a single test, each test seeds its own key values (notes 10–11, 20–24, 30–31
 * and items 40–43, among others) so that inserts never collide and queries by company or note only
 * see that test's rows. Each test seeds through one context, then reads through a new one, so
 * results come from the database.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaRecolhimento;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.DemonstrativoRessarcimentoIcmsST;
using FunruralSenar = Jalritor.ERP.Dominio.Relatorios.Fiscal.RelatorioFunruralSenar.RelatorioFunruralSenar;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.Royalties;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio;
using SqlServer.Tests;
using Xunit;
using ReinfEvento = Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades.Reinf;
using FiltrosReinf = Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades.Filtros;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// REINF events kept on the context over the SQL Server stand-in: an event recorded, listed for
    /// its company, period and event code, and dropped when its return is a rejection; the payments
    /// to legal persons with the paid share withheld; the FUNDEINFRA of the Funrural report's
    /// products; the notes of the royalties report; the ICMS-ST refund statement; and the
    /// interstate payment slip's printed line.
    /// </summary>
    public class FiscalObrigacoesTests : IClassFixture<SqlServerStub>
    {
        /// <summary>
        /// Shared server from the class fixture; it supplies both the server-level and the ERP
        /// connection strings.
        /// </summary>
        private readonly SqlServerStub _servidor;

        public FiscalObrigacoesTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            // The connection string without a database name reaches the server itself, so the ERP
            // database can be created before any context opens it; Abrir would fail if this step
            // ran later.
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = 'ERP') CREATE DATABASE ERP", master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                // Every CREATE TABLE is guarded by OBJECT_ID so that the constructor, which runs
                // once per test, leaves tables and the rows of earlier tests in place.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_Empresas') IS NULL CREATE TABLE TAB_Empresas (Cod int PRIMARY KEY, Descricao varchar(100) NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_Clientes') IS NULL CREATE TABLE TAB_Clientes (Cod int PRIMARY KEY, Descricao varchar(100) NULL, CNPJ varchar(14) NULL, CPF varchar(11) NULL, TipoPessoa bit NULL, CodCidades int NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_NaturezaOperacao') IS NULL CREATE TABLE TAB_NaturezaOperacao (Cod int PRIMARY KEY, Tipo bit NULL, GerarRegistroR4010 bit NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_Notas') IS NULL CREATE TABLE TAB_Notas (Cod int PRIMARY KEY, NFeID varchar(44) NULL, CodEmpresas int NOT NULL, CodClientes int NOT NULL, CodNaturezaOperacao int NOT NULL, NumeroNota bigint NOT NULL, Serie varchar(3) NULL, DataEmissao datetime NOT NULL, Situacao varchar(1) NULL, Tipo bit NULL, ValorContabil money NULL, ValorTotalProduto money NULL, ValorRoyalties money NULL, BaseCalculoINSS decimal(20,2) NULL, ValorINSS money NULL, BaseCalculoCSLL money NULL, ValorCSLL money NULL, BaseCalculoIRRF money NULL, ValorIRF money NULL, BaseCalculoPISRetencao money NULL, ValorPISRetencao money NULL, BaseCalculoCOFINSRetencao money NULL, ValorCOFINSRetencao money NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_NotasItens') IS NULL CREATE TABLE TAB_NotasItens (Cod int PRIMARY KEY, CodNotas int NOT NULL, CodProdutos int NULL, CodigoNaturezaRendimento varchar(5) NULL, QuantidadeLiquida decimal(18,4) NOT NULL DEFAULT 0, ItemSequencia int NULL, DescricaoProduto varchar(100) NULL, CFOP varchar(4) NULL, ValorTotal money NULL, ValorBase money NULL, ValorICM money NULL, PercentualAliquotaICM varchar(10) NULL, BaseCalculoICMSubstituicao money NULL, ValorSubstituicaoTributaria money NULL, PercentualSubstituicaoTributaria decimal(8,4) NULL, ValorFUNDEINFRA money NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_Produtos') IS NULL CREATE TABLE TAB_Produtos (Cod int PRIMARY KEY, Descricao varchar(100) NULL, UnidadeVenda varchar(6) NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_ProdutosCodigoBarra') IS NULL CREATE TABLE TAB_ProdutosCodigoBarra (Cod int PRIMARY KEY, CodProdutos int NULL, CodigoBarra varchar(20) NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_Cidades') IS NULL CREATE TABLE TAB_Cidades (Cod int PRIMARY KEY, Descricao varchar(60) NULL, Estado varchar(2) NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_NotasItensRessarcimentoICMSST') IS NULL CREATE TABLE TAB_NotasItensRessarcimentoICMSST (Cod int PRIMARY KEY, Quantidade decimal(18,4) NULL, CodNotasItensSaida int NOT NULL, CodNotasItensCompra int NOT NULL, CodNotas int NOT NULL)");
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_FinanceiroBancosCaixa') IS NULL CREATE TABLE TAB_FinanceiroBancosCaixa (Cod int PRIMARY KEY, CodEmpresas int NOT NULL, Data datetime NOT NULL, Valor money NULL, CodNotas int NULL, CodFinanceiroTitulosPagamentos int NULL, ValorAdicionalBaixaTitulos tinyint NULL)");
                // Cod is an IDENTITY here, unlike the other tables, so a recorded REINF event gets
                // its key from the database and the test reads it back from the saved entity.
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_Reinf') IS NULL CREATE TABLE TAB_Reinf (Cod int IDENTITY(1,1) PRIMARY KEY, CodEmpresas int NOT NULL, CodEmpresasContribuinte int NOT NULL, Evento varchar(10) NULL, IDEvento varchar(50) NULL, IDLote varchar(50) NULL, IDArquivo varchar(50) NULL, PeriodoApuracao varchar(7) NULL, CodUsuarios int NOT NULL, Situacao varchar(50) NULL, XMLEnvio varchar(max) NULL, XMLRetorno varchar(max) NULL, Hash varchar(100) NULL, NumeroRecibo varchar(50) NULL, DataHoraProcesso datetime NULL, CodRetorno int NULL, NumeroProtocoloEntrada varchar(50) NULL, ProtocoloEnvioLote varchar(50) NULL, CNPJPrestador varchar(14) NULL, InscricaoTomador varchar(14) NULL, InscricaoEstabelecimento varchar(14) NULL, InscricaoProdutor varchar(14) NULL, CNPJBeneficiarioPessoaJuridica varchar(14) NULL, CPFBeneficiarioPessoaFisica varchar(11) NULL, IndicativoAberturaFechamentoR4000 tinyint NOT NULL, EventoExcluido varchar(10) NULL, IDEventoExcluido varchar(50) NULL)");
            }
        }

        /// <summary>
        /// Each call opens a new context on the ERP database. Separate contexts for writing and
        /// reading keep one phase's tracked entities from answering the next phase's queries.
        /// </summary>
        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        /// <summary>
        /// Builds an R-2010 event for company 5, which is also the contributor. IDEvento joins the
        /// provider CNPJ and the period, so two events with different periods or providers get
        /// different ids.
        /// </summary>
        private static ReinfEvento Evento2010(string periodo, string cnpjPrestador) => new ReinfEvento
        {
            CodEmpresas = 5, CodEmpresasContribuinte = 5, Evento = "2010", IDEvento = "ID" + cnpjPrestador + periodo,
            PeriodoApuracao = periodo, CodUsuarios = 1, CNPJPrestador = cnpjPrestador, Situacao = "Enviado"
        };

        [Fact]
        public void EventoGravadoEhListadoNoSeuPeriodoEExcluidoQuandoRejeitado()
        {
            int cod;
            using (var db = Abrir())
            {
                // Gravar returns the saved entity, and its Cod is the identity value the database
                // assigned. The rejection step later reuses it to address the same row.
                cod = new GravarReinf(db).Gravar(Evento2010("2024-03", "11222333000181"), persisteEntidade: true).Cod;
                // An April event for another provider: it must stay out of the March listing, and
                // it is the one row left for company 5 after the rejection.
                new GravarReinf(db).Gravar(Evento2010("2024-04", "44555666000199"), persisteEntidade: true);
            }

            using (var db = Abrir())
            {
                // There is only an end date. With March 31 as the limit, the 2024-03 event is
                // listed and the 2024-04 event is not, so Assert.Single fails if the period bound
                // is ignored.
                var filtros = new FiltrosReinf { Evento = "2010", CodEmpresas = new List<int> { 5 }, DataFinal = new DateTime(2024, 3, 31) };
                var linha = Assert.Single(new ConsultarReinf(db).CarregarDados(filtros).ToList());
                Assert.Equal(cod, linha.Cod);
                Assert.Equal("11222333000181", linha.Documento);
                // An event with no closing record is listed with an empty closing situation rather
                // than null.
                Assert.Equal("", linha.SituacaoFechamento);
            }

            using (var db = Abrir())
            {
                var rejeitado = Evento2010("2024-03", "11222333000181");
                // Edit with the stored Cod makes Gravar act on the existing row. A CodRetorno of 1
                // marks the return as a rejection, and the next block expects the row to be
                // deleted, not updated.
                rejeitado.Edit = true;
                rejeitado.Cod = cod;
                rejeitado.CodRetorno = 1;
                new GravarReinf(db).Gravar(rejeitado, persisteEntidade: true);
            }

            using (var db = Abrir())
            {
                Assert.False(db.TAB_Reinf.Any(r => r.Cod == cod));
                // Only the April event remains, which shows the deletion removed just the rejected
                // row.
                Assert.Equal(1, db.TAB_Reinf.Count(r => r.CodEmpresas == 5));
            }
        }

        [Fact]
        public void EventoDeServicosPedeUmaEmpresaENotasEscolhidas()
        {
            // Two companies and an empty note list break two rules at once. The first call reports
            // the company rule, so the company count is checked before the selected notes.
            var filtros = new FiltrosReinf { Evento = "R2010", CodEmpresas = new List<int> { 5, 6 }, EmpresaContribuinte = 5, DataInicial = new DateTime(2024, 3, 1), DataFinal = new DateTime(2024, 3, 31), CodigosNotas = new List<int>() };

            // No database is needed for either check: GerarReinf throws RegraDeNegocioException
            // before it returns data.
            var variasEmpresas = Assert.Throws<RegraDeNegocioException>(() => new Reinf(ContextoSemServidor.Abrir()).GerarReinf(filtros));
            Assert.Equal("Para este evento selecione apenas uma empresa!", variasEmpresas.Message);

            filtros.CodEmpresas = new List<int> { 5 };
            var semNotas = Assert.Throws<RegraDeNegocioException>(() => new Reinf(ContextoSemServidor.Abrir()).GerarReinf(filtros));
            Assert.Contains("Não foi selecionado nenhum registro", semNotas.Message);
        }

        [Fact]
        public void PagamentoAPessoaJuridicaLevaAParteRetidaDoQueFoiPago()
        {
            using (var db = Abrir())
            {
                // Client 1 is a legal person with a CNPJ, and client 2 is an individual with a
                // CPF. The R-4020 event must list only payments to client 1.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Clientes (Cod, Descricao, CNPJ, CPF, TipoPessoa) VALUES (1, 'Consultoria Alfa', '11222333000181', NULL, 1), (2, 'Joao Prestador', NULL, '12345678909', 0)");
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_NaturezaOperacao (Cod, GerarRegistroR4010) VALUES (1, 0)");
                // Note 10 has 1000 of accounting value and withholdings of 15 IRRF, 10 CSLL, 6.5
                // PIS and 30 COFINS, 61.5 in all, which leaves a net value of 938.5. Note 11 has
                // exactly half of each value.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Notas (Cod, CodEmpresas, CodClientes, CodNaturezaOperacao, NumeroNota, Serie, DataEmissao, Situacao, Tipo, ValorContabil, BaseCalculoIRRF, ValorIRF, BaseCalculoCSLL, ValorCSLL, BaseCalculoPISRetencao, ValorPISRetencao, BaseCalculoCOFINSRetencao, ValorCOFINSRetencao) VALUES " +
                    "(10, 5, 1, 1, 100, '1', '2024-03-05', 'N', 0, 1000, 1000, 15, 1000, 10, 1000, 6.5, 1000, 30), (11, 5, 2, 1, 101, '1', '2024-03-06', 'N', 0, 500, 500, 7.5, 500, 5, 500, 3.25, 500, 15)");
                // The item's income nature code 17001 is carried onto the payment line.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_NotasItens (Cod, CodNotas, CodProdutos, CodigoNaturezaRendimento) VALUES (1, 10, 7, '17001')");
                // Half of the note's net value paid in March; a later payment, an additional value of a
                // settlement and a payment to an individual stay out of the legal-person event.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_FinanceiroBancosCaixa (Cod, CodEmpresas, Data, Valor, CodNotas, ValorAdicionalBaixaTitulos) VALUES " +
                    "(50, 5, '2024-03-20', 469.25, 10, 0), (51, 5, '2024-04-02', 469.25, 10, 0), (52, 5, '2024-03-21', 12, 10, 1), (53, 5, '2024-03-22', 469.25, 11, 0)");
            }

            using (var db = Abrir())
            {
                var filtros = new FiltrosReinf { Evento = "R4020", CodEmpresas = new List<int> { 5 }, DataInicial = new DateTime(2024, 3, 1), DataFinal = new DateTime(2024, 3, 31) };
                // The filter covers March 2024 for company 5, so only payment 50 qualifies.
                // Payment 51 falls in April, payment 52 has the additional-value flag set, and
                // payment 53 pays note 11 of the individual.
                var pagamento = Assert.Single(new Reinf(db).RetornaNotasContribuicoesPrevidenciarias(filtros).ToList());

                Assert.Equal(50, pagamento.CodFinanceiroBancosCaixa);
                Assert.Equal("11222333000181", pagamento.CNPJCPF);
                Assert.Equal("17001", pagamento.CodigoNaturezaRendimento);
                // The net value is the note's whole net, 1000 − 61.5 = 938.5, and not the amount
                // paid in this payment.
                Assert.Equal(938.5m, pagamento.ValorLiquido);
                // The payment of 469.25 is half of the 938.5 net, so CSLL is 10 × 469.25 / 938.5 =
                // 5. PIS (6.5 → 3.25) and COFINS (30 → 15) follow the same share.
                Assert.Equal(5m, pagamento.ValorCSLLPgto);
                Assert.Equal(3.25m, pagamento.ValorPISPgto);
                Assert.Equal(15m, pagamento.ValorCOFINSPgto);
                Assert.Equal(15m, pagamento.ValorIRRFPgto);
            }
        }

        [Fact]
        public void RoyaltiesListaAsSaidasNormaisDoPeriodoComSuaQuantidade()
        {
            using (var db = Abrir())
            {
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Empresas (Cod, Descricao) VALUES (6, 'Sementes Sul')");
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Clientes (Cod, Descricao, CNPJ, CPF, TipoPessoa) VALUES (3, 'Fazenda Boa Vista', NULL, '98765432100', 0)");
                // Nature 2 is an exit type (Tipo 1) and nature 3 an entry type (Tipo 0). Note 23
                // uses nature 3 and has Tipo 0.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_NaturezaOperacao (Cod, Tipo, GerarRegistroR4010) VALUES (2, 1, 0), (3, 0, 0)");
                // An exit with royalties; one cancelled, one without royalties, one entry and one of
                // another month stay out.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Notas (Cod, CodEmpresas, CodClientes, CodNaturezaOperacao, NumeroNota, Serie, DataEmissao, Situacao, Tipo, ValorTotalProduto, ValorRoyalties) VALUES " +
                    "(20, 6, 3, 2, 300, '1', '2024-05-10', 'N', 1, 8000, 240), (21, 6, 3, 2, 301, '1', '2024-05-11', 'C', 1, 5000, 150), (22, 6, 3, 2, 302, '1', '2024-05-12', 'N', 1, 4000, 0), " +
                    "(23, 6, 3, 3, 303, '1', '2024-05-13', 'N', 0, 3000, 90), (24, 6, 3, 2, 304, '1', '2024-06-01', 'N', 1, 1000, 30)");
                // Note 20 has two items, 150 and 50, so the expected quantity is their sum.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_NotasItens (Cod, CodNotas, CodProdutos, QuantidadeLiquida) VALUES (20, 20, 8, 150), (21, 20, 9, 50)");
            }

            using (var db = Abrir())
            {
                // The filter asks for company 6, exits only, in May 2024. Of notes 20–24, only
                // note 20 meets every condition.
                var filtros = new FiltrosRoyalties { CodEmpresas = 6, Tipo = TipoEntradaSaida.Saida, DataInicial = new DateTime(2024, 5, 1), DataFinal = new DateTime(2024, 5, 31) };
                // The report is built here with a null first constructor argument and only the
                // context, so data loading must not depend on that argument.
                var nota = Assert.Single(new Royalties(null, db).CarregarDadosRelatorio(filtros).ToList());

                Assert.Equal(300, nota.NumeroNota);
                Assert.Equal("Sementes Sul", nota.Empresa);
                Assert.Equal("Fazenda Boa Vista", nota.Emitente);
                Assert.Equal(240m, nota.ValorRoyalties);
                // The net value is the product total less royalties: 8000 − 240 = 7760.
                Assert.Equal(7760m, nota.ValorLiquido);
                // The quantity adds the net quantities of the note's items: 150 + 50 = 200.
                Assert.Equal(200m, nota.Quantidade);
            }
        }

        [Fact]
        public void RessarcimentoDeIcmsSTSoAchaAsVendasLigadasNoPeriodo()
        {
            using (var db = Abrir())
            {
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Cidades (Cod, Descricao, Estado) VALUES (1, 'Curitiba', 'PR')");
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Clientes (Cod, Descricao, CNPJ, CPF, TipoPessoa, CodCidades) VALUES (4, 'Mercado Central', '55666777000155', NULL, 1, 1)");
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Produtos (Cod, Descricao, UnidadeVenda) VALUES (9, 'Oleo lubrificante', 'UN')");
                // Nature 4 serves both notes, and the note's own Tipo tells purchase (0) from sale
                // (1).
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_NaturezaOperacao (Cod, Tipo, GerarRegistroR4010) VALUES (4, 1, 0)");
                // A purchase of 10 with ICMS-ST and a sale of 4 of them in July, linked for the refund.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Notas (Cod, NFeID, CodEmpresas, CodClientes, CodNaturezaOperacao, NumeroNota, Serie, DataEmissao, Situacao, Tipo) VALUES " +
                    "(30, 'NFe30', 7, 4, 4, 500, '1', '2024-06-20', 'N', 0), (31, 'NFe31', 7, 4, 4, 501, '1', '2024-07-10', 'N', 1)");
                // Only the purchase item has an ICMS base (1000 at 12%) and an ST base (1500 at
                // 18%). The sale item, with CFOP 5405, carries zeros.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_NotasItens (Cod, CodNotas, CodProdutos, QuantidadeLiquida, ItemSequencia, CFOP, ValorBase, PercentualAliquotaICM, BaseCalculoICMSubstituicao, PercentualSubstituicaoTributaria) VALUES " +
                    "(30, 30, 9, 10, 1, '1403', 1000, '12', 1500, 18), (31, 31, 9, 4, 1, '5405', 0, '0', 0, 0)");
                // The link points from sale item 31 to purchase item 30 for 4 units and belongs to
                // sale note 31. Without this row no sale would count as refundable.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_NotasItensRessarcimentoICMSST (Cod, Quantidade, CodNotasItensSaida, CodNotasItensCompra, CodNotas) VALUES (1, 4, 31, 30, 31)");
            }

            using (var db = Abrir())
            {
                // Company 7 has no linked sale in August, so the statement stops at its document
                // check with a RegraDeNegocioException.
                var agosto = new FiltrosDemonstrativoRessarcimentoIcmsST { CodEmpresas = 7, Empresa = "Loja", TipoMovimento = TipoMovimento.Saidas, DataInicial = new DateTime(2024, 8, 1), DataFinal = new DateTime(2024, 8, 31) };
                var semDocumentos = Assert.Throws<RegraDeNegocioException>(() => new DemonstrativoRessarcimentoIcmsST(null, db).GerarBytes(agosto));
                Assert.Contains("Não encontrado documentos", semDocumentos.Message);

                // In July the linked sale is found, so the statement goes past the document check to
                // its layout, which only the site's resources hold.
                var julho = new FiltrosDemonstrativoRessarcimentoIcmsST { CodEmpresas = 7, Empresa = "Loja", TipoMovimento = TipoMovimento.Saidas, DataInicial = new DateTime(2024, 7, 1), DataFinal = new DateTime(2024, 7, 31) };
                // Record.Exception captures any failure so that the next assertion can accept
                // success or a missing resource, and reject every other error.
                var erro = Record.Exception(() => new DemonstrativoRessarcimentoIcmsST(null, db).GerarBytes(julho));
                Assert.True(erro == null || erro is System.Resources.MissingManifestResourceException, erro?.Message);
            }
        }

        [Fact]
        public void ResumoDoFunruralSomaOFundeinfraPorProdutoDasNotasPedidas()
        {
            using (var db = Abrir())
            {
                // Product 40 appears in notes 40, 41 and 42; product 41 appears only in note 41.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Produtos (Cod, Descricao, UnidadeVenda) VALUES (40, 'Soja em grao', 'KG'), (41, 'Milho em grao', 'KG')");
                // Item 43 belongs to note 42, which is not requested, so its 99 must not be
                // summed. Item 41 has a NULL FUNDEINFRA.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_NotasItens (Cod, CodNotas, CodProdutos, QuantidadeLiquida, ValorFUNDEINFRA) VALUES " +
                    "(40, 40, 40, 1000, 12.5), (41, 41, 40, 500, NULL), (42, 41, 41, 800, 7.25), (43, 42, 40, 100, 99)");
            }

            using (var db = Abrir())
            {
                // The result is ordered by product code so the assertions can index it: soja (40)
                // first, milho (41) second.
                var resumo = new FunruralSenar(db).RetornaResumoProdutosNotasCompras(new List<int> { 40, 41 }).OrderBy(p => p.CodProdutos).ToList();

                Assert.Equal(2, resumo.Count);
                Assert.Equal("Soja em grao", resumo[0].DescricaoProduto);
                // Soja sums 12.5 from note 40 with the NULL from note 41, giving 12.5. The NULL
                // neither adds to the sum nor turns the total into null.
                Assert.Equal(12.5m, resumo[0].ValorFUNDEINFRA);
                // Milho has one requested item, so its total is that item's 7.25.
                Assert.Equal(7.25m, resumo[1].ValorFUNDEINFRA);
            }
        }

        [Fact]
        public void LinhaDigitavelDaGuiaSaiEmBlocosComSeusDigitos()
        {
            // The 48 digits form four groups of 12.
            var linha = Gerar.FormatarLinhaDigitavel("858000000011234567890129876543210987654321098765");

            // Each group is printed as its first 11 digits, a space, its twelfth digit, and a
            // space before the next group. For example, 858000000011 becomes "85800000001 1".
            Assert.Equal("85800000001 1 23456789012 9 87654321098 7 65432109876 5", linha);
        }
    }
}
