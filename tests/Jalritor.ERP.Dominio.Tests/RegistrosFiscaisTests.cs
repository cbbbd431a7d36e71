/*
 * Creates the ERP database if it is missing and gives it narrow hand-written tables, each created
 * only when absent. Tests insert rows with explicit keys by raw SQL, run a fiscal generator in a
 * fresh context and assert its totals. Each test uses its own company or head-office codes and
 * keys, so rows left by the others in the shared database don't enter its results. Two helpers
 * build PIS/COFINS credit items and run the March calculation of head office 7, and
 * TabelasDoModelo creates model tables where a test needs them.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Text;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDICMSIPI.Registro1601.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.ClassificacaoTributaria;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.NCM;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.RelatorioFiscalSaidasMS;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using SqlServer.Tests;
using Xunit;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// Fiscal records built from their filters on the context over the SQL Server stand-in.
    /// </summary>
    public class RegistrosFiscaisTests : IClassFixture<SqlServerStub>
    {
        private readonly SqlServerStub _servidor;

        public RegistrosFiscaisTests(SqlServerStub servidor)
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
                // Each entry is the name and column list of a CREATE TABLE statement. The tests
                // insert explicit Cod values everywhere except the EFD tables, which are the only
                // ones with IDENTITY keys.
                foreach (string tabela in new[]
                {
                    "TAB_Clientes (Cod int PRIMARY KEY, Descricao varchar(100) NULL, TipoPessoa bit NULL, CNPJ varchar(20) NULL, CPF varchar(20) NULL, CodCidades int NULL)",
                    "TAB_Cidades (Cod int PRIMARY KEY, Estado varchar(2) NULL)",
                    "TAB_BandeirasCartao (Cod int PRIMARY KEY, CodClientes int NULL)",
                    "TAB_Bancos (Cod int PRIMARY KEY, IntermediadorPagamento int NULL)",
                    "TAB_NaturezaOperacao (Cod int PRIMARY KEY, ListarRelatorioFiscalSaidasMS bit NULL, FinalidadeNFe tinyint NULL)",
                    "TAB_Produtos (Cod int PRIMARY KEY, Descricao varchar(100) NULL)",
                    "TAB_Notas (Cod int PRIMARY KEY, CodEmpresas int NOT NULL, CodClientes int NOT NULL, CodNaturezaOperacao int NOT NULL DEFAULT 0, NumeroNota bigint NOT NULL, DataEmissao datetime NOT NULL, Situacao varchar(1) NULL, Tipo bit NULL)",
                    "TAB_NotasItens (Cod int PRIMARY KEY, CodNotas int NOT NULL, CodProdutos int NOT NULL, CFOP varchar(5) NULL, QuantidadeLiquida decimal(19,4) NOT NULL, ValorUnitario money NULL, ValorTotal money NULL, ValorFUNDERSUL decimal(15,2) NULL, ValorFUNDEMS decimal(15,2) NULL, ValorBase money NULL, ValorICM money NULL, SituacaoTributaria varchar(3) NULL)",
                    "TAB_ContabilidadePlanoContas (Cod int PRIMARY KEY, IncluirCalculoPDAGROMS bit NULL)",
                    "TAB_ConhecimentosTransporte (Cod int PRIMARY KEY)",
                    "TAB_ConhecimentosTransporteOS (Cod int PRIMARY KEY)",
                    "TAB_FinanceiroTitulos (Cod int PRIMARY KEY, CodEmpresas int NULL, CodClientes int NULL, CodNotas int NULL, CodConhecimentosTransporte int NULL, CodConhecimentosTransporteOS int NULL, CodBandeirasCartao int NULL, CodPlanoContas int NULL, Tipo varchar(1) NULL, DataEmissao datetime NULL, Valor money NULL)",
                    "TAB_FinanceiroRecibosPagamentosCartao (Cod int PRIMARY KEY, CodEmpresas int NOT NULL, CodClientes int NOT NULL, CodBandeirasCartao int NULL, Valor decimal(19,4) NOT NULL, DataVencimento datetime NULL, TEFDataTransacao datetime NULL)",
                    "TAB_FinanceiroBancosCaixa (Cod int PRIMARY KEY, CodEmpresas int NOT NULL, CodBancos int NULL, Data datetime NULL, Tipo bit NULL, Historico varchar(100) NULL, CodFinanceiroTitulosPagamentos int NULL, CodNotas int NULL, Valor money NULL)",
                    "TAB_EFDContribuicoesSaldosCreditos (Cod int IDENTITY(1,1) PRIMARY KEY, CodEmpresasMatriz int NULL, AnoMes int NOT NULL, Tipo tinyint NOT NULL, CodigoCredito int NOT NULL, ValorCredito money NULL, ValorCreditoUsado money NULL, ValorCreditoUsadoAnterior money NULL, ValorUsado money NULL, GeradoPelaApuracao bit NOT NULL, DataAlteracao datetime NOT NULL, CodUsuariosAlteracao int NOT NULL)",
                    "TAB_EFDContribuicoesSaldosValoresRetidosFonte (Cod int IDENTITY(1,1) PRIMARY KEY, CodEmpresasMatriz int NULL, AnoMes int NOT NULL, Tipo tinyint NOT NULL, IndicadorNaturezaRetencao nvarchar(max) NULL, ValorTotalRetencao money NULL, ValorRetencaoDeduzida money NULL, ValorRetencaoPedidoRestituicao money NULL, ValorRetencaoDeclaracaoCompensacao money NULL, ValorSaldoRetencao money NULL)",
                    "TAB_EFDContribuicoesM350 (Cod int IDENTITY(1,1) PRIMARY KEY, CodEmpresasMatriz int NULL, AnoMes int NOT NULL, ValorTotalFolhaSalario money NULL, ValorTotalExclusaoBaseCalculo money NULL, ValorTotalBaseCalculo money NULL, AliquotaPIS money NULL, ValorTotalContribuicaoFolhaSalario money NULL)",
                    "TAB_EFDContribuicoesExclusaoBaseCooperativa (Cod int IDENTITY(1,1) PRIMARY KEY, CodEmpresasMatriz int NULL, Tipo tinyint NOT NULL, CodigoContribuicao tinyint NOT NULL, AnoMes int NOT NULL, ValorExclusaoGeral money NULL, ValorExclusaoEspecifico money NULL)",
                    "TAB_EFDContribuicoesM110M510 (Cod int IDENTITY(1,1) PRIMARY KEY, CodEmpresasMatriz int NULL, Tipo tinyint NOT NULL, AnoMes int NOT NULL, IndicadorAjuste tinyint NOT NULL, CodigoCredito int NOT NULL, CodigoAjuste nvarchar(2) NULL, NumeroDocumento nvarchar(20) NULL, DescricaoAjuste nvarchar(50) NULL, DataReferencia datetime NULL, Valor money NULL)",
                    "TAB_EFDContribuicoesM220M620 (Cod int IDENTITY(1,1) PRIMARY KEY, CodEmpresasMatriz int NULL, Tipo tinyint NOT NULL, AnoMes int NOT NULL, CodigoContribuicao tinyint NOT NULL, IndicadorAjuste tinyint NOT NULL, CodigoAjuste nvarchar(2) NULL, NumeroDocumento nvarchar(20) NULL, DescricaoAjuste nvarchar(50) NULL, DataReferencia datetime NULL, Valor money NULL)",
                })
                {
                    // The table name is the text before the first space, so "TAB_Cidades (Cod int
                    // ..." gives TAB_Cidades.
                    string nome = tabela.Substring(0, tabela.IndexOf(' '));
                    // OBJECT_ID guards the create, so the statement is skipped for a table already
                    // present, which keeps whatever columns it had.
                    db.Database.ExecuteSqlCommand("IF OBJECT_ID('" + nome + "') IS NULL CREATE TABLE " + tabela);
                }
            }
        }

        /// <summary>
        /// Each caller disposes the context; statements run through ExecuteSqlCommand are sent at
        /// once, so the next context sees their rows.
        /// </summary>
        private DataBaseEntities Abrir() => new DataBaseEntities(_servidor.ConnectionString("ERP"));

        [Fact]
        public void Registro1601TotalizaOsRecebimentosPorCartaoPorInstituicao()
        {
            using (var db = Abrir())
            {

                // Client 20 is the one that card brand 5 points to, and so becomes the paying
                // institution of the card totals.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Clientes (Cod, Descricao) VALUES (10, 'Mercado Central'), (20, 'Credenciadora')");
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_BandeirasCartao (Cod, CodClientes) VALUES (5, 20)");
                // Bank 3 is flagged as a payment intermediary and bank 4 is not.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Bancos (Cod, IntermediadorPagamento) VALUES (3, 1), (4, 0)");
                // A sale in the period and one in the next month.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Notas (Cod, CodEmpresas, CodClientes, NumeroNota, DataEmissao, Situacao, Tipo) VALUES (100, 1, 10, 555, '2024-03-10', 'N', 1), (101, 1, 10, 556, '2024-04-02', 'N', 1)");
                // CT-e 7 exists only as a key for the service title below.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_ConhecimentosTransporte (Cod) VALUES (7)");
                // Two equal card installments and a bank slip of the March note, the April note's card title, a CT-e's card title.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_FinanceiroTitulos (Cod, CodEmpresas, CodClientes, CodNotas, CodConhecimentosTransporte, CodBandeirasCartao, Tipo, DataEmissao, Valor) VALUES " +
                    "(1, 1, 10, 100, NULL, 5, 'R', '2024-03-10', 50), (2, 1, 10, 100, NULL, 5, 'R', '2024-03-10', 50), (3, 1, 10, 100, NULL, NULL, 'R', '2024-03-10', 100), " +
                    "(4, 1, 10, 101, NULL, 5, 'R', '2024-04-02', 70), (5, 1, 10, NULL, 7, 5, 'R', '2024-03-12', 80)");
                // The card receipt is due in April but its TEF transaction is in March, and the
                // March record counts its 30, so the transaction date decides the period.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_FinanceiroRecibosPagamentosCartao (Cod, CodEmpresas, CodClientes, CodBandeirasCartao, Valor, DataVencimento, TEFDataTransacao) VALUES (1, 1, 10, 5, 30, '2024-04-15', '2024-03-15')");
                // A loose receipt on the intermediary's account, and one on an ordinary account.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_FinanceiroBancosCaixa (Cod, CodEmpresas, CodBancos, Data, Tipo, Historico, Valor) VALUES (1, 1, 3, '2024-03-20', 1, 'Pix avulso', 25), (2, 1, 4, '2024-03-21', 1, 'Depósito', 40)");
            }

            using (var db = Abrir())
            {
                var filtro = new FiltrosEFD { CodEmpresas = 1, DataInicial = new DateTime(2024, 3, 1), DataFinal = new DateTime(2024, 3, 31) };
                // Builds the records for company 1 in March; ToList runs the query while the
                // context is still open.
                var registros = new RegrasDeNegocio.Fiscal.EFDICMSIPI.Registro1601.Registro1601(db).Gerar(filtro).ToList();

                // One record for the card institution, client 20, and one under client code 0 for
                // receipts with no institution.
                Assert.Equal(2, registros.Count);
                var cartao = registros.Single(r => r.CodClientesPagamento == 20);
                Assert.Null(cartao.CodClientesIntermediador);
                // Only the two card installments of the March note count, 50 + 50; the bank slip
                // has no card brand, and the April note's 70 is outside the period.
                Assert.Equal(100m, cartao.ValorBrutoVendas);
                // The CT-e title of 80 on card brand 5 is counted as service provision, apart from
                // the sales.
                Assert.Equal(80m, cartao.ValorBrutoPrestacaoServico);
                Assert.Equal(30m, cartao.ValorTotalOutros);
                var semInstituicao = registros.Single(r => r.CodClientesPagamento == 0);
                // The 25 on intermediary bank 3 lands here; the 40 deposited on ordinary bank 4
                // appears in neither record.
                Assert.Equal(25m, semInstituicao.ValorTotalOutros);
            }
        }
            [Fact]
        public void RelatorioFiscalSaidasMSApuraOIcmsLiquidoComOsCreditosDoPeriodo()
        {
            using (var db = Abrir())
            {
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Cidades (Cod, Estado) VALUES (1, 'MS')");
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Clientes (Cod, Descricao, TipoPessoa, CNPJ, CodCidades) VALUES (30, 'Fazenda Nova', 1, '12345678000195', 1)");
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Produtos (Cod, Descricao) VALUES (40, 'SOJA EM GRAOS')");
                // A listed sale, a listed return (NF-e purpose 4) and a nature left out of the report.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_NaturezaOperacao (Cod, ListarRelatorioFiscalSaidasMS, FinalidadeNFe) VALUES (50, 1, 1), (51, 1, 4), (52, 0, 1)");
                // All three notes belong to company 2 and fall in May; note 201 has Tipo 0, so it
                // is the return's entry note.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Notas (Cod, CodEmpresas, CodClientes, CodNaturezaOperacao, NumeroNota, DataEmissao, Situacao, Tipo) VALUES " +
                    "(200, 2, 30, 50, 900, '2024-05-05', 'N', 1), (201, 2, 30, 51, 901, '2024-05-20', 'N', 0), (202, 2, 30, 52, 902, '2024-05-21', 'N', 1)");
                // Full base (CST 00), reduced base (CST 20), the return's full base, and the unlisted note's item.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_NotasItens (Cod, CodNotas, CodProdutos, CFOP, QuantidadeLiquida, ValorUnitario, ValorTotal, ValorBase, ValorICM, SituacaoTributaria) VALUES " +
                    "(300, 200, 40, '5101', 100, 80, 8000, 8000, 1000, '000'), (301, 200, 40, '5101', 50, 80, 4000, 4000, 500, '020'), " +
                    "(302, 201, 40, '1201', 10, 80, 800, 800, 100, '000'), (303, 202, 40, '5101', 10, 80, 800, 800, 999, '000')");
                // Plan account 60 is flagged for the PDAGRO calculation, so the title of 50 below,
                // on that account in May, becomes the PDAGRO credit.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_ContabilidadePlanoContas (Cod, IncluirCalculoPDAGROMS) VALUES (60, 1)");
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_FinanceiroTitulos (Cod, CodEmpresas, CodClientes, CodPlanoContas, Tipo, DataEmissao, Valor) VALUES (400, 2, 30, 60, 'R', '2024-05-10', 50)");
            }

            string relatorio;
            using (var db = Abrir())
            {
                // WORD output mode makes GerarBytes return text, decoded here as UTF-8 and
                // searched for table cells.
                var filtros = new FiltrosRelatorioFiscalSaidasMS { CodEmpresas = 2, Empresa = "2", DataInicial = new DateTime(2024, 5, 1), DataFinal = new DateTime(2024, 5, 31), ModoImpressao = Jalritor.Util.ModoImpressao.WORD };
                // Worked total: 1,000 + 500 on sales less 100 on the return is 1,400; taking off
                // 270, 75 and 50 leaves 1,005.
                relatorio = Encoding.UTF8.GetString(new RelatorioFiscalSaidasMS(null, db).GerarBytes(filtros));
            }

            Assert.Contains("<td>901</td>", relatorio);
            // Note 902's nature is not flagged for the report, so neither its number nor its ICMS
            // of 999 enters the listing or the total.
            Assert.DoesNotContain("<td>902</td>", relatorio);
            // ICMS of 1,500 on sales less 100 on the return, less the net presumed credit (30% of the
            // full-base ICMS: 300 - 30), the granted credit (15% of the reduced-base ICMS: 75) and the
            // PDAGRO credit (50).
            Assert.Contains(string.Format("RECOLHER:</td><td>0</td><td>0</td><td>{0}</td>", 1005.0000m), relatorio);
        }

        [Fact]
        public void ApuracaoDeCreditosLancaOAjusteDoCodigoUmaVezMesmoComDuasAliquotas()
        {
            // A PIS and a COFINS increase of March for credit code 101, bought at two rates of each.
            using (var db = Abrir())
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_EFDContribuicoesM110M510 (CodEmpresasMatriz, Tipo, AnoMes, IndicadorAjuste, CodigoCredito, CodigoAjuste, DescricaoAjuste, DataReferencia, Valor) VALUES " +
                    "(7, 1, 202403, 1, 101, '01', 'Acordo', '2024-03-31', 10), (7, 2, 202403, 1, 101, '01', 'Acordo', '2024-03-31', 46)");

            // Each item has base 1,000 and credit code 101; PIS at 1.65 and 0.65, and COFINS at
            // 7.6 and 3, give two rates for each contribution.
            var apuracao = ApurarCreditos(Credito(TipoPISCOFINS.PIS, 50, 1.65m), Credito(TipoPISCOFINS.PIS, 50, 0.65m), Credito(TipoPISCOFINS.COFINS, 50, 7.6m), Credito(TipoPISCOFINS.COFINS, 50, 3m));

            // One M100 per PIS rate, yet the March increase of 10 is summed once across them, and
            // only one M110 is written.
            Assert.Equal(2, apuracao.M100.Count);
            Assert.Equal(10m, apuracao.M100.Sum(m => m.VL_AJUS_ACRES));
            Assert.Single(apuracao.M100.SelectMany(m => m.M110));
            // The same holds for COFINS: the increase of 46 appears once over its two M500
            // records.
            Assert.Equal(46m, apuracao.M500.Sum(m => m.VL_AJUS_ACRES));
            Assert.Single(apuracao.M500.SelectMany(m => m.M510));
        }

        [Fact]
        public void ApuracaoDeCreditosComCst67TrazSeuCredito()
        {
            // CST 67 at 1.65 on base 1,000 gives Valor 16.5 through Credito's 10 × rate.
            var apuracao = ApurarCreditos(Credito(TipoPISCOFINS.PIS, 67, 1.65m));

            Assert.Equal(16.5m, apuracao.M100.Single().VL_CRED);
        }

        [Fact]
        public void ApuracaoNaoCumulativaDescontaOsCreditosDoPeriodoDaContribuicao()
        {
            // PIS of 33.00 on a sale of 2,000 at 1.65%, less the credit of 16.50 on a purchase.
            var venda = new MV_Movimento { Registro = "C170", TipoPisCofins = TipoPISCOFINS.PIS, CodigoContribuicao = "01", CST = 1, BaseCalculo = 2000m, Aliquota = 1.65m, Valor = 33m };
            // A debit of 33 from the sale against a credit of 16.5 from the purchase, both PIS at
            // 1.65.
            var apuracao = ApurarCreditos(venda, Credito(TipoPISCOFINS.PIS, 50, 1.65m));

            // 33 − 16.5 = 16.5: the credit discounted, the non-cumulative contribution to pay, the
            // total to pay and the M205 debit all come to 16.5.
            Assert.Equal(16.5m, apuracao.M200.VL_TOT_CRED_DESC);
            Assert.Equal(16.5m, apuracao.M200.VL_CONT_NC_REC);
            Assert.Equal(16.5m, apuracao.M200.VL_TOT_CONT_REC);
            Assert.Equal(16.5m, apuracao.M200.M205.VL_DEBITO);
        }

        [Fact]
        public void RecalculoDoMesZeraOValorUsadoSoDosSaldosDaEmpresaApurada()
        {
            // Both head offices hold a February balance for code 101, with 20 and 30 already used.
            using (var db = Abrir())
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_EFDContribuicoesSaldosCreditos (CodEmpresasMatriz, AnoMes, Tipo, CodigoCredito, ValorCredito, ValorCreditoUsado, ValorUsado, GeradoPelaApuracao, DataAlteracao, CodUsuariosAlteracao) VALUES " +
                    "(21, 202402, 1, 101, 50, 20, 20, 0, '2024-03-01', 1), (22, 202402, 1, 101, 50, 30, 30, 0, '2024-03-01', 1)");

            var apuracao = new MV_Apuracao();
            // March with no movements for head office 21, and with AtualizarSaldos on, so the
            // stored balances are recalculated.
            using (var db = Abrir())
                new GeraRegistroApuracao(db).GeraApuracao(ref apuracao, new List<MV_Movimento>(), new Filtros
                {
                    MesAno = "032024", CodEmpresasMatriz = 21, NaturezaPessoaJuridica = "00", GerarApuracao = true, AtualizarSaldos = true, RegimeApuracaoContribuicao = Jalritor.Util.RegimeApuracaoContribuicoes.EscrituracaoExclusivamenteNaoCumulativo
                });

            using (var db = Abrir())
            {
                Assert.Equal(0m, db.TAB_EFDContribuicoesSaldosCreditos.Single(s => s.CodEmpresasMatriz == 21).ValorUsado);
                // Head office 21's used value is reset to 0, while head office 22's 30 is left
                // untouched.
                Assert.Equal(30m, db.TAB_EFDContribuicoesSaldosCreditos.Single(s => s.CodEmpresasMatriz == 22).ValorUsado);
            }
        }

        [Fact]
        public void ApuracaoIcmsQueFalhaAoGravarMantemOMesJaApurado()
        {
            using (var db = Abrir())
            {
                // These tables are created from their model types, including the audit table of
                // the audit model.
                foreach (var tabela in new[] { typeof(TAB_ICMApuracao), typeof(TAB_ICMApuracaoAjustes), typeof(TAB_ICMApuracaoAjustesDocumentos), typeof(Repositorio.ModelAuditoria.TAB_Auditoria) })
                    TabelasDoModelo.Criar(db, tabela);
                // An April result of company 3 with 100 to pay; the failing save must leave this
                // row in place.
                db.TAB_ICMApuracao.Add(new TAB_ICMApuracao { CodEmpresas = 3, AnoMes = 202404, ValorIcmsRecolher = 100m });
                db.SaveChanges();
            }

            // The month again, with an adjustment whose description is longer than its column.
            var nova = new ApuracaoICMS { CodEmpresas = 3, AnoMes = 202404, AjustesICMS = new List<ApuracaoICMSAjustes> { new ApuracaoICMSAjustes { CodigoAjuste = "MS020001", DescricaoAjuste = new string('x', 60), ValorAjuste = 5m } } };
            using (var db = Abrir())
            {
                db.SessionUser = new SessionUser { Cod = 1 };
                // ThrowsAny accepts whatever exception type the oversized description raises
                // during the save.
                Assert.ThrowsAny<Exception>(() => new GravarApuracaoICMS(db).Gravar(nova, true));
            }

            // A fresh context reads the stored row, which still holds 100.
            using (var db = Abrir())
                Assert.Equal(100m, db.TAB_ICMApuracao.Single(a => a.CodEmpresas == 3 && a.AnoMes == 202404).ValorIcmsRecolher);
        }

        /// <summary>
        /// A purchase item of credit code 101 with a base of 1,000 at the rate given.
        /// </summary>
        private static MV_Movimento Credito(TipoPISCOFINS tipo, int cst, decimal aliquota) => new MV_Movimento
        {
            Registro = "C170", TipoPisCofins = tipo, CodigoCredito = 101, CST = cst, NaturezaBaseCalculoCredito = "01", BaseCalculo = 1000m, Aliquota = aliquota, Valor = 10m * aliquota
        };

        /// <summary>
        /// The PIS/COFINS calculation of March 2024 of head office 7, without its balances.
        /// </summary>
        private MV_Apuracao ApurarCreditos(params MV_Movimento[] movimento)
        {
            // GeraApuracao fills this object through its ref parameter.
            var apuracao = new MV_Apuracao();
            // Each call uses its own context and a new result object; AtualizarSaldos is not set
            // here, unlike in the recalculation test.
            using (var db = Abrir())
                new GeraRegistroApuracao(db).GeraApuracao(ref apuracao, movimento.ToList(), new Filtros
                {
                    MesAno = "032024", CodEmpresasMatriz = 7, NaturezaPessoaJuridica = "00", GerarApuracao = true, RegimeApuracaoContribuicao = Jalritor.Util.RegimeApuracaoContribuicoes.EscrituracaoExclusivamenteNaoCumulativo
                });
            return apuracao;
        }

        /// <summary>
        /// With the portal out of reach (nothing answers at its address), the tax classification
        /// and NCM updates record no check date, so the next call tries again.
        /// </summary>
        [Fact]
        public void ClassificacaoTributariaENCMSemPortalNaoGravamADataDaVerificacao()
        {
            // The configuration and NCM tables come from the model; TAB_Empresas only needs the
            // city link.
            using (var db = Abrir())
            {
                TabelasDoModelo.Criar(db, typeof(TAB_ConfiguradorGeral));
                TabelasDoModelo.Criar(db, typeof(TAB_NCM));
                db.Database.ExecuteSqlCommand("IF OBJECT_ID('TAB_Empresas') IS NULL CREATE TABLE TAB_Empresas (Cod int PRIMARY KEY, CodCidades int NULL)");
                // City 43 in RS, and company 1 placed in it.
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Cidades (Cod, Estado) VALUES (43, 'RS')");
                db.Database.ExecuteSqlCommand("INSERT INTO TAB_Empresas (Cod, CodCidades) VALUES (1, 43)");
                // A configuration row with default values, so both check dates start null.
                db.Set<TAB_ConfiguradorGeral>().Add(new TAB_ConfiguradorGeral());
                db.SaveChanges();
            }

            using (var db = Abrir())
            {
                // The checks run as user 1, with client code 7 in the session.
                db.SessionUser = new SessionUser { Cod = 1, CodigoCliente = 7 };
                new IntegrarClassificacaoTributaria(db).VerificaAlteracaoClassificacaoTributaria();
                new IntegrarNCM(db).VerificaAlteracaoNCM();
            }

            using (var db = Abrir())
            {
                Assert.Null(db.ConfGeral.DataUltimaVerificacaoClassificacaoTributaria);
                Assert.Null(db.ConfGeral.DataUltimaVerificacaoNCM);
            }
        }
    }
}
