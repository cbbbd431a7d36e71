/*
 * Runs financial routines against a database of its own, ERPFinanceiro, on the SqlServerStub
 * fixture. CriarTabela creates each table the tests touch from the model's storage metadata. Each
 * test seeds rows through one context, calls the routine under test on a fresh context and checks
 * the outcome on another fresh one, so assertions read what was saved rather than tracked
 * entities. The payment return tests share two helpers. NovoTitulo creates a bank numbered 341 and
 * a payable whose bar code ends in that bank's Cod. Importar writes a one-segment CNAB 240 return
 * file for that payable and loads it either as the routines do or as the return screen does. The
 * other tests cover cost-centre rows of titles and payment slips, a bank's collection settings,
 * remittances, bank reconciliation and card (TEF) payments. The screen-driven tests run inside a
 * web request opened by RequisicaoWeb and restore it in finally.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Core.Metadata.Edm;
using System.Data.Entity.Infrastructure;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Text;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Remessas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Titulos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Titulos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosCentrosCusto.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using SqlServer.Tests;
using Xunit;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Enumerados;
using RetornosPagamento = Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Retornos.Retornos;
using TiposDesconto = Jalritor.Boleto.Cobranca.UtilBoleto.TiposDesconto;
using Situacao = Jalritor.ERP.Dominio.Relatorios.Financeiro.ConciliacaoBancaria.SituacaoLancamento;

namespace Jalritor.ERP.Dominio.Tests
{
    /// <summary>
    /// The financial jobs on the context over the SQL Server stand-in: a bill paid as the bank's
    /// payment return file reports it, a title saved and removed with its cost-centre split, a
    /// payment slip's payable in the parameters' cost centre, and the bank's collection settings a
    /// remittance is written with.
    /// </summary>
    public class FinanceiroTests : IClassFixture<SqlServerStub>
    {
        /// <summary>
        /// A database name apart from the ERP one the other test classes use, so these tables are
        /// kept separate on the shared fixture server.
        /// </summary>
        private const string Banco = "ERPFinanceiro";
        /// <summary>
        /// 44 characters. NovoTitulo keeps the first 40 and appends the bank's Cod in four digits,
        /// so each bank's title gets a distinct bar code of the same length.
        /// </summary>
        private const string CodigoBarras = "34191790010104351004791020150008291070026000";

        private readonly SqlServerStub _servidor;

        public FinanceiroTests(SqlServerStub servidor)
        {
            _servidor = servidor;
            ContextoSemServidor.Abrir().Dispose();
            using (var master = new SqlConnection(_servidor.ConnectionString()))
            {
                master.Open();
                // The statement does nothing when the database already exists, so each test's
                // constructor can run it.
                new SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = '" + Banco + "') CREATE DATABASE " + Banco, master).ExecuteNonQuery();
            }
            using (var db = Abrir())
            {
                // CriarTabela skips any table that already exists, so this list is passed again
                // for every test.
                foreach (var tabela in new[] { typeof(TAB_Bancos), typeof(TAB_FinanceiroTitulos), typeof(TAB_FinanceiroOcorrencias),
                    typeof(TAB_FinanceiroTitulosPagamentosRetornos), typeof(TAB_FinanceiroTitulosCentrosCusto), typeof(TAB_FinanceiroTitulosCobranca), typeof(Jalritor.ERP.Dominio.Repositorio.ModelAuditoria.TAB_Auditoria),
                    typeof(TAB_FinanceiroBancosCaixa), typeof(TAB_FinanceiroBancosCaixaExtratos), typeof(TAB_FinanceiroBancosCaixaExtratosConciliacao), typeof(TAB_ContabilidadePlanoContas), typeof(TAB_FinanceiroTitulosPagamentos),
                    typeof(TAB_NotasFormasPagamento), typeof(TAB_BandeirasCartao), typeof(TAB_Usuarios), typeof(TAB_Empresas), typeof(TAB_GerenciadoresComunicacaoWeb), typeof(TAB_Clientes), typeof(TAB_Cidades) })
                    CriarTabela(db, tabela);
            }
        }

        private DataBaseEntities Abrir()
        {
            var db = new DataBaseEntities(_servidor.ConnectionString(Banco));
            // Every context carries user 1 as SessionUser. CodEmpresa is left unset.
            db.SessionUser = new SessionUser { Cod = 1 };
            return db;
        }

        [Fact]
        public void ContaPagaNoRetornoDoBancoFicaRegistradaNoTitulo()
        {
            // A new bank per test, so Importar's lookup of the title by CodBancos finds only this
            // title.
            var (codBancos, codTitulo) = NovoTitulo(150m);

            // The value is written in cents with occurrence code 00.
            using (var db = Abrir())
                Importar(db, codBancos, Guid.NewGuid(), ValorCnab(150m), "00");

            using (var db = Abrir())
            {
                // The payment date is the one the J segment carries.
                var retorno = db.TAB_FinanceiroTitulosPagamentosRetornos.Single(r => r.CodFinanceiroTitulos == codTitulo);
                Assert.Equal(150m, retorno.ValorPago);
                Assert.Equal(new DateTime(2024, 3, 15), retorno.DataPagamento);
                // The occurrence was written padded to ten characters, so it is trimmed before
                // comparing.
                Assert.Equal("00", retorno.OcorrenciaCodigoMotivo.Trim());

                var ocorrencia = db.TAB_FinanceiroOcorrencias.Single(o => o.CodFinanceiroTitulos == codTitulo);
                // The occurrence text starts with the code followed by " - " and then its
                // description.
                Assert.StartsWith("00 - ", ocorrencia.Ocorrencia);
            }
        }

        [Fact]
        public void MesmoPagamentoEmOutroArquivoNaoEntraDuasVezes()
        {
            var (codBancos, codTitulo) = NovoTitulo(80m);

            // Two files with different GUIDs carry the same payment of the same title. Only one
            // return row and one occurrence may come out of them.
            using (var db = Abrir())
                Importar(db, codBancos, Guid.NewGuid(), ValorCnab(80m), "00");
            using (var db = Abrir())
                Importar(db, codBancos, Guid.NewGuid(), ValorCnab(80m), "00");

            using (var db = Abrir())
            {
                Assert.Equal(1, db.TAB_FinanceiroTitulosPagamentosRetornos.Count(r => r.CodFinanceiroTitulos == codTitulo));
                Assert.Equal(1, db.TAB_FinanceiroOcorrencias.Count(o => o.CodFinanceiroTitulos == codTitulo));
            }
        }

        [Fact]
        public void TituloGravadoComSeusCentrosDeCustoEExcluidoComEles()
        {
            int codTitulo;
            using (var db = Abrir())
            {
                // 200 + 100 of cost-centre split equals the title's 300.
                var titulo = new GravarTitulos(db).Gravar(new MV_Titulos
                {
                    Tipo = "P",
                    Numero = "NF 77",
                    Sequencia = 1,
                    Valor = 300m,
                    DataEmissao = new DateTime(2024, 3, 1),
                    DataVencimento = new DateTime(2024, 3, 31),
                    TitulosCentrosCusto = new List<MV_TitulosCentrosCusto>
                    {
                        new MV_TitulosCentrosCusto { CodCentrosCusto = 1, Valor = 200m },
                        new MV_TitulosCentrosCusto { CodCentrosCusto = 2, CodSubCentrosCusto = 0, Valor = 100m }
                    }
                });
                codTitulo = titulo.Cod;
            }

            using (var db = Abrir())
            {
                // Ordered by centre so index 1 is centre 2.
                var centros = db.TAB_FinanceiroTitulosCentrosCusto.Where(cc => cc.CodFinanceiroTitulos == codTitulo).OrderBy(cc => cc.CodCentrosCusto).ToList();
                Assert.Equal(new[] { 200m, 100m }, centros.Select(cc => cc.Valor));
                // The 0 given as CodSubCentrosCusto for the second centre comes back as null.
                Assert.Null(centros[1].CodSubCentrosCusto);

                // The check below shows that the title's cost-centre rows go with it.
                new ExcluirTitulos(db).Excluir(codTitulo, true);
            }

            using (var db = Abrir())
            {
                Assert.False(db.TAB_FinanceiroTitulos.Any(t => t.Cod == codTitulo));
                Assert.False(db.TAB_FinanceiroTitulosCentrosCusto.Any(cc => cc.CodFinanceiroTitulos == codTitulo));
            }
        }

        /// <summary>
        /// The payable of a payment slip whose invoice has no cost-centre split (another invoice
        /// has one): its one cost-centre row is the parameters' centre and sub-centre with the
        /// slip's whole value.
        /// </summary>
        [Fact]
        public void TituloDaGuiaSemRateioFicaNoCentroDeCustoDosParametros()
        {
            // A total of 110 on a principal of 100; the cost-centre row is expected to carry the
            // full 110.
            var guia = new Jalritor.Integracoes.GuiaRecolhimento.Entidades.GuiaRecolhimento { CodNotas = 11, NumeroNota = 4321, ValorTotal = 110m, ValorPrincipal = 100m, DataVencimento = new DateTime(2024, 4, 10) };
            var parametros = new Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaRecolhimento.Entidades.ParametrosGerarGuiaRecolhimento { CodCentrosCusto = 7, CodSubCentrosCusto = 3 };
            // This split belongs to note 12, not the slip's note 11, so the slip's own note has no
            // split.
            parametros.NotasCentrosCusto.Add(new Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaRecolhimento.Entidades.NotasCentrosCusto { CodNotas = 12, CodCentrosCusto = 9, Valor = 50m });
            int codTitulo;
            // GerarFinanceiro is non-public, so it is called by reflection with the slip, the
            // parameters and true. Its return value is cast to int as the new title's Cod.
            using (var db = Abrir())
                codTitulo = (int)typeof(Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaRecolhimento.Gerar).GetMethod("GerarFinanceiro", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
                    .Invoke(new Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaRecolhimento.Gerar(db), new object[] { guia, parametros, true });

            using (var db = Abrir())
            {
                // Single: exactly one cost-centre row, centre 7 and sub-centre 3 from the
                // parameters, holding the whole 110.
                var centro = db.TAB_FinanceiroTitulosCentrosCusto.Single(cc => cc.CodFinanceiroTitulos == codTitulo);
                Assert.Equal(7, centro.CodCentrosCusto);
                Assert.Equal(3, centro.CodSubCentrosCusto);
                Assert.Equal(110m, centro.Valor);
            }
        }

        [Fact]
        public void DescontoDoSicrediNoLayout400SemCodigoSaiComoValorAteAData()
        {
            // The bank row is only built and passed in, never saved: layout "400", discount code
            // 0, a discount of 2.5 and file sequence 7.
            var banco = new TAB_Bancos { NumeroBanco = 748, SicrediLayout = "400", SicrediCodigoDesconto = 0, SicrediDesconto = 2.5m, SicrediSequenciaArquivo = 7 };

            // The context is opened without a server.
            var dados = new PesquisarBancos(ContextoSemServidor.Abrir()).PegaDadosBanco(banco);

            // Discount code 0 comes out as PontualidadeValor with CodigoDesconto 1, and the 2.5 is
            // carried in PercentualDesconto.
            Assert.Equal(TiposDesconto.PontualidadeValor, dados.TipoDescontoPadrao);
            Assert.Equal(1, dados.CodigoDesconto);
            Assert.Equal(2.5m, dados.PercentualDesconto);
            Assert.Equal(7, dados.SequenciaArquivo);
            Assert.Equal(1, dados.PadraoJuros);
            // Layout "400" selects CNAB400.
            Assert.Equal(Jalritor.Boleto.Layout.CNAB400, dados.Layout);
        }

        [Fact]
        public void RemessaDePagamentoRecusaTitulosComDataDePagamentoPassada()
        {
            // One title due yesterday and one due today, for bank number 341 with
            // RotinasAutomaticas set.
            var remessa = new MV_RemessaPagamento
            {
                Banco = new MV_Banco { NumeroBanco = 341 },
                SequenciaArquivo = 1,
                RotinasAutomaticas = true,
                Titulos = new List<MV_ConsultaTitulos>
                {
                    new MV_ConsultaTitulos { NumeroSequencia = "120-1", DataPagamento = DateTime.Today.AddDays(-1), CodEmpresas = 1 },
                    new MV_ConsultaTitulos { NumeroSequencia = "131-2", DataPagamento = DateTime.Today, CodEmpresas = 1 }
                }
            };

            // The context is opened without a server; Gerar refuses the remittance with a
            // RegraDeNegocioException.
            var erro = Assert.Throws<RegraDeNegocioException>(() => new Remessas(ContextoSemServidor.Abrir()).Gerar(remessa));

            // The message names the past-dated title 120-1 and leaves out today's 131-2.
            Assert.Contains("120-1", erro.Message);
            Assert.DoesNotContain("131-2", erro.Message);
        }

        [Fact]
        public void ConciliacaoBancariaDoPeriodoMostraConciliadoSugestaoESaldoDoDia()
        {
            // One day with a paid statement line already linked to its bank entry, and a received
            // line whose matching bank entry is not linked.
            var dia = new DateTime(2024, 5, 6);
            int codBancos, codExtratoPago, codBancoPago, codExtratoRecebido, codBancoRecebido;
            using (var db = Abrir())
            {
                var banco = new TAB_Bancos { Descricao = "Conta movimento", NumeroBanco = 1 };
                db.TAB_Bancos.Add(banco);
                db.SaveChanges();
                codBancos = banco.Cod;

                // Statement values are signed, -150 paid and 80 received. Bank entries hold
                // positive values, with Tipo false for the payment and true for the receipt.
                var extratoPago = new TAB_FinanceiroBancosCaixaExtratos { CodBancos = codBancos, Data = dia, Historico = "PAGTO FORNECEDOR", Documento = "991", Valor = -150m };
                var extratoRecebido = new TAB_FinanceiroBancosCaixaExtratos { CodBancos = codBancos, Data = dia, Historico = "TED RECEBIDA", Documento = "992", Valor = 80m };
                var bancoPago = new TAB_FinanceiroBancosCaixa { CodBancos = codBancos, Data = dia, Tipo = false, Numero = "NF 10", Historico = "Pagamento NF 10", Valor = 150m };
                var bancoRecebido = new TAB_FinanceiroBancosCaixa { CodBancos = codBancos, Data = dia, Tipo = true, Numero = "REC 5", Historico = "Recebimento cliente", Valor = 80m };
                db.TAB_FinanceiroBancosCaixaExtratos.Add(extratoPago);
                db.TAB_FinanceiroBancosCaixaExtratos.Add(extratoRecebido);
                db.TAB_FinanceiroBancosCaixa.Add(bancoPago);
                db.TAB_FinanceiroBancosCaixa.Add(bancoRecebido);
                db.SaveChanges();
                codExtratoPago = extratoPago.Cod; codBancoPago = bancoPago.Cod; codExtratoRecebido = extratoRecebido.Cod; codBancoRecebido = bancoRecebido.Cod;

                // Only the payment pair is linked in the reconciliation table; the receipt pair is
                // left for the report to suggest.
                db.TAB_FinanceiroBancosCaixaExtratosConciliacao.Add(new TAB_FinanceiroBancosCaixaExtratosConciliacao { CodFinanceiroBancosCaixa = codBancoPago, CodFinanceiroBancosCaixaExtratos = codExtratoPago });
                db.SaveChanges();
            }

            List<Jalritor.ERP.Dominio.Relatorios.Financeiro.ConciliacaoBancaria.MV_ConsultaConciliacaoBancaria> linhas;
            using (var db = Abrir())
                linhas = new Jalritor.ERP.Dominio.Relatorios.Financeiro.ConciliacaoBancaria.ConciliacaoBancaria(null, db)
                    .RetornaDadosTela(new Jalritor.ERP.Dominio.Relatorios.Financeiro.ConciliacaoBancaria.FiltrosConciliacaoBancaria { CodBancos = codBancos, DataInicial = dia, DataFinal = dia });

            var conciliado = linhas.Single(l => l.CodLancamentoExtrato == codExtratoPago);
            Assert.Equal(codBancoPago, conciliado.CodLancamentoBanco);
            // The linked pair is shown as Conciliado.
            Assert.Equal(Situacao.Conciliado, conciliado.SituacaoLancamento);

            var sugerido = linhas.Single(l => l.CodLancamentoExtrato == codExtratoRecebido);
            Assert.Equal(codBancoRecebido, sugerido.CodLancamentoBanco);
            // The unlinked 80 entry is paired with the 80 statement line as Recomendacao.
            Assert.Equal(Situacao.Recomendacao, sugerido.SituacaoLancamento);

            // The last row is the day's balance line. The statement gives -150 + 80 = -70 and the
            // bank entries give 80 - 150 = -70, so both sides agree.
            var saldo = linhas.Last();
            Assert.Equal("S", saldo.SaldoDia);
            Assert.Equal(saldo.ValorLancamentoExtrato, saldo.ValorLancamentoBanco);
            Assert.Equal(Situacao.SaldoDiaIgual, saldo.SituacaoLancamento);
        }

        [Fact]
        public void ConciliacaoBancariaDoIntermediadorMostraOLancamentoSemTransacaoQueSobra()
        {
            // Two bank entries of 100 without a transaction ID against one statement line of 100.
            var dia = new DateTime(2024, 5, 7);
            int codBancos, codSugerido, codSobra;
            using (var db = Abrir())
            {
                // A bank with a payment intermediary. Both bank entries of 100 have no transaction
                // ID, and there is one statement line of 100.
                var banco = new TAB_Bancos { Descricao = "Conta intermediador", NumeroBanco = 1, IntermediadorPagamento = TipoDeIntermediadorPagamento.PulsarPay };
                db.TAB_Bancos.Add(banco);
                db.SaveChanges();
                codBancos = banco.Cod;

                db.TAB_FinanceiroBancosCaixaExtratos.Add(new TAB_FinanceiroBancosCaixaExtratos { CodBancos = codBancos, Data = dia, Historico = "TED RECEBIDA", Documento = "993", Valor = 100m });
                var sugerido = new TAB_FinanceiroBancosCaixa { CodBancos = codBancos, Data = dia, Tipo = true, Numero = "REC 6", Historico = "Recebimento cliente", Valor = 100m };
                var sobra = new TAB_FinanceiroBancosCaixa { CodBancos = codBancos, Data = dia, Tipo = true, Numero = "REC 7", Historico = "Recebimento outro cliente", Valor = 100m };
                db.TAB_FinanceiroBancosCaixa.Add(sugerido);
                db.TAB_FinanceiroBancosCaixa.Add(sobra);
                db.SaveChanges();
                codSugerido = sugerido.Cod; codSobra = sobra.Cod;
            }

            List<Jalritor.ERP.Dominio.Relatorios.Financeiro.ConciliacaoBancaria.MV_ConsultaConciliacaoBancaria> linhas;
            using (var db = Abrir())
                linhas = new Jalritor.ERP.Dominio.Relatorios.Financeiro.ConciliacaoBancaria.ConciliacaoBancaria(null, db)
                    .RetornaDadosTela(new Jalritor.ERP.Dominio.Relatorios.Financeiro.ConciliacaoBancaria.FiltrosConciliacaoBancaria { CodBancos = codBancos, DataInicial = dia, DataFinal = dia });

            // Each bank entry appears exactly once: one paired with the statement line, the other
            // as an entry left over.
            Assert.Single(linhas, l => l.CodLancamentoBanco == codSugerido);
            Assert.Single(linhas, l => l.CodLancamentoBanco == codSobra);
        }

        [Fact]
        public void PagamentoTEFExcluidoDaVendaAbertaLevaTodasAsParcelasDoMesmoNSU()
        {
            int parcela1, parcela2, outroCartao;
            using (var db = Abrir())
            {
                // The card brand uses TEF. All three payments are unconfirmed TEF card payments of
                // user 1.
                var bandeira = new TAB_BandeirasCartao { UtilizaTEF = true };
                db.TAB_BandeirasCartao.Add(bandeira);
                db.SaveChanges();

                // Acquirer, date and time are the same for all three; only the NSU and the value
                // differ.
                Func<string, decimal, TAB_NotasFormasPagamento> cartao = (nsu, valor) => new TAB_NotasFormasPagamento
                {
                    CodUsuarios = 1, Tipo = (byte)Jalritor.Util.FormaPagamento.Cartao, CodBandeirasCartao = bandeira.Cod, Valor = valor,
                    TransacaoTEF = true, TEFConfirmado = false, NSUCartao = nsu, TEFRedeAdquirente = "REDE", TEFDataTransacao = new DateTime(2024, 5, 6), TEFHoraTransacao = "101500"
                };
                // Two instalments share NSU 123456, 60 + 40 = 100; the third has another NSU.
                var p1 = cartao("123456", 60m);
                var p2 = cartao("123456", 40m);
                var outro = cartao("999001", 25m);
                db.TAB_NotasFormasPagamento.Add(p1);
                db.TAB_NotasFormasPagamento.Add(p2);
                db.TAB_NotasFormasPagamento.Add(outro);
                db.SaveChanges();
                parcela1 = p1.Cod; parcela2 = p2.Cod; outroCartao = outro.Cod;
            }

            // Removing instalment 1 with false is expected to also take instalment 2, which has
            // the same NSU.
            using (var db = Abrir())
                new Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.TEFNota(db, 1).ExcluirTransacao(parcela1, false);

            using (var db = Abrir())
            {
                Assert.False(db.TAB_NotasFormasPagamento.Any(f => f.Cod == parcela1 || f.Cod == parcela2));
                var restante = db.TAB_NotasFormasPagamento.Single(f => f.Cod == outroCartao);
                // The payment with the other NSU stays, and afterwards its TEFConfirmado is true.
                Assert.True(restante.TEFConfirmado);
            }
        }

        [Fact]
        public void CancelamentoTEFSemRespostaDoTerminalNaoMarcaOPagamentoComoCancelado()
        {
            int codPagamento;
            using (var db = Abrir())
            {
                // A confirmed TEF card payment with no card brand set.
                var pagamento = new TAB_NotasFormasPagamento
                {
                    CodUsuarios = 1, Tipo = (byte)Jalritor.Util.FormaPagamento.Cartao, Valor = 70m, TransacaoTEF = true, TEFConfirmado = true,
                    NSUCartao = "555001", TEFRedeAdquirente = "REDE", TEFDataTransacao = new DateTime(2024, 5, 6), TEFHoraTransacao = "090000"
                };
                db.TAB_NotasFormasPagamento.Add(pagamento);
                db.SaveChanges();
                codPagamento = pagamento.Cod;
            }

            using (var db = Abrir())
            {
                var pagamentos = db.TAB_NotasFormasPagamento.Where(f => f.Cod == codPagamento).ToList();
                // Cancelling with null as the second argument throws, and any exception type is
                // accepted.
                Assert.ThrowsAny<Exception>(() => new Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.TEFNota(db, 1).CancelarTransacaoTEF(pagamentos, null, true));
            }

            // NotEqual against true accepts both false and null, so the saved row just must not be
            // marked as cancelled.
            using (var db = Abrir())
                Assert.NotEqual(true, db.TAB_NotasFormasPagamento.Single(f => f.Cod == codPagamento).TEFCancelado);
        }

        [Fact]
        public void RemessaDePagamentoGeradaNaTelaImprimeOResumoDosTitulos()
        {
            int codEmpresa, codTitulo;
            using (var db = Abrir())
            {
                // A supplier's bill of 1,200.50, 200.00 of it paid, of a company of Chapecó.
                var cidade = new TAB_Cidades { Descricao = "CHAPECO", Estado = "SC" };
                db.Set<TAB_Cidades>().Add(cidade);
                db.SaveChanges();
                // The company refers to the city saved just above.
                var empresa = new TAB_Empresas { Descricao = "MATRIZ", RazaoSocial = "AGRO PAGADORA LTDA", CNPJ = "11222333000181", Endereco = "RUA A", EnderecoNr = "1", Bairro = "CENTRO", CEP = "89800000", CodCidades = cidade.Cod };
                var fornecedor = new TAB_Clientes { Descricao = "TRANSPORTES SUL", CNPJ = "33444555000166" };
                db.Set<TAB_Empresas>().Add(empresa);
                db.Set<TAB_Clientes>().Add(fornecedor);
                db.SaveChanges();
                // Due five days from today, with 200 of 1,200.50 already paid.
                var titulo = new TAB_FinanceiroTitulos { Tipo = "P", CodEmpresas = empresa.Cod, CodClientes = fornecedor.Cod, Numero = "880", Sequencia = 1, CodigoBarras = CodigoBarras,
                    Valor = 1200.50m, ValorPago = 200m, DataEmissao = new DateTime(2026, 3, 1), DataVencimento = DateTime.Today.AddDays(5) };
                db.TAB_FinanceiroTitulos.Add(titulo);
                db.SaveChanges();
                codEmpresa = empresa.Cod;
                codTitulo = titulo.Cod;
            }

            var configuracao = RequisicaoWeb.GuardaConfiguracao();
            // The remittance's files are looked for in this session afterwards.
            var sessao = RequisicaoWeb.AbrirComSessao("remessa", "RemessaPagamento.aspx");
            List<string> arquivos;
            try
            {
                // The panel is placed on a page and passed to the remittance as its UpdatePanel,
                // as the screen does.
                var pagina = new System.Web.UI.Page();
                var painel = new System.Web.UI.UpdatePanel();
                pagina.Controls.Add(painel);
                using (var db = Abrir())
                    new Remessas(db).Gerar(new MV_RemessaPagamento
                    {
                        Banco = new MV_Banco { NumeroBanco = 341, Descricao = "ITAU PAGAMENTOS", ConvenioPagamento = "123456", Agencia = "1234", Conta = "12345", DigitoConta = "6" },
                        SequenciaArquivo = 1,
                        UpdatePanel = painel,
                        Titulos = new List<MV_ConsultaTitulos> { new MV_ConsultaTitulos { CodFinanceiroTitulos = codTitulo, NumeroSequencia = "880-1", DataPagamento = DateTime.Today, CodEmpresas = codEmpresa } }
                    });
                // Every MemoryStream in the session is decoded as ISO-8859-1, which yields both
                // the remittance file and the summary PDF.
                arquivos = Enumerable.Range(0, sessao.Count).Select(i => sessao[i]).OfType<MemoryStream>().Select(m => Encoding.GetEncoding("ISO-8859-1").GetString(m.ToArray())).ToList();
            }
            finally
            {
                System.Web.HttpContext.Current = null;
                configuracao();
            }

            // Beside the remittance file, the summary's PDF: the title with what is left to pay
            // (1,200.50 less 200.00 paid), scheduled for today.
            string resumo = arquivos.Single(a => a.StartsWith("%PDF"));
            Assert.Contains("(Banco: ITAU PAGAMENTOS) Tj", resumo);
            // The value shown is 1,200.50 - 200.00 = 1,000.50, written with four decimals. The
            // dates use DateTime's default text in the current culture.
            Assert.Contains(string.Format("(880-1 | {0} | TRANSPORTES SUL | {1} | {2} | {3} | {4}) Tj", CodigoBarras, new DateTime(2026, 3, 1), DateTime.Today.AddDays(5), DateTime.Today, 1000.5000m), resumo);
        }

        [Fact]
        public void RetornoDePagamentoCarregadoNaTelaImprimeOsTitulosDoArquivo()
        {
            // The same bank and title helper the routine-driven import tests use.
            var (codBancos, codTitulo) = NovoTitulo(150m);

            var configuracao = RequisicaoWeb.GuardaConfiguracao();
            RequisicaoWeb.AbrirComSessao("retorno", "Retorno.aspx");
            string relatorio;
            try
            {
                using (var db = Abrir())
                {
                    // pelaTela: true loads the file as the return screen does, inside the request
                    // opened above.
                    Importar(db, codBancos, Guid.NewGuid(), ValorCnab(150m), "00", pelaTela: true);
                    // The print for company 1 and this bank is decoded as ISO-8859-1 text.
                    relatorio = Encoding.GetEncoding("ISO-8859-1").GetString(new Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Impressao.Retorno.RetornoPagamento(null, db)
                        .GerarBytes(new Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Impressao.Retorno.FiltrosRetornoPagamento { CodEmpresas = 1, Banco = "Itaú", CodBanco = codBancos }));
                }
            }
            finally
            {
                System.Web.HttpContext.Current = null;
                configuracao();
            }

            // The file's J segment: the supplier, due 10/03, paid 15/03, 150 of 150, settled.
            Assert.Contains("| D" + codBancos + " |  |  | FORNECEDOR | " + CodigoBarras.Substring(0, 40) + codBancos.ToString("0000") + " |", relatorio);
            // The segment's due date, the header's date and the segment's payment date, followed
            // by the two value fields, both 150.
            Assert.Contains(string.Format("| 10/03/2024 00:00:00 | 16/03/2024 00:00:00 | 15/03/2024 00:00:00 | {0} | {0} |", 150m), relatorio);
            Assert.Contains("|  | True | 00 - Pagamento Efetuado", relatorio);
        }

        /// <summary>
        /// A bank of code 341 and a bill to pay through it, with a bar code of its own.
        /// </summary>
        private (int codBancos, int codTitulo) NovoTitulo(decimal valor)
        {
            // Each call creates a new bank, so Importar's lookup by CodBancos finds exactly this
            // one title.
            using (var db = Abrir())
            {
                var banco = new TAB_Bancos { Descricao = "Itaú", NumeroBanco = 341 };
                db.TAB_Bancos.Add(banco);
                db.SaveChanges();
                // The bar code is the first 40 characters of CodigoBarras plus the bank Cod in
                // four digits, so Cod 7 ends in 0007. A Cod above 9999 would make it 45 characters
                // long.
                var titulo = new TAB_FinanceiroTitulos { Tipo = "P", Numero = "D" + banco.Cod, Sequencia = 1, CodBancos = banco.Cod, CodigoBarras = CodigoBarras.Substring(0, 40) + banco.Cod.ToString("0000"), Valor = valor, ValorPago = 0m };
                db.TAB_FinanceiroTitulos.Add(titulo);
                db.SaveChanges();
                return (banco.Cod, titulo.Cod);
            }
        }

        /// <summary>
        /// A CNAB 240 payment return of bank 341 with one J segment (the title's bar code, due on
        /// 10/03/2024, paid on 15/03/2024) carrying the given occurrence code, imported as the
        /// routines do or, <paramref name="pelaTela"/>, loaded as the return screen does.
        /// </summary>
        private void Importar(DataBaseEntities db, int codBancos, Guid arquivo, string valor, string ocorrencia, bool pelaTela = false)
        {
            var banco = db.TAB_Bancos.Find(codBancos);
            // Single assumes one title per bank, which NovoTitulo ensures.
            var titulo = db.TAB_FinanceiroTitulos.Single(t => t.CodBancos == codBancos);
            // The file name comes from the GUID, and the same GUID is passed as IDGuid.
            string caminho = Path.Combine(Path.GetTempPath(), arquivo.ToString("N") + ".ret");

            // The header line is 240 spaces with 341 in the first three positions, 2 at index 142
            // and a DDMMYYYY date from index 143.
            var header = new StringBuilder(new string(' ', 240));
            // Remove followed by Insert at the same index overwrites a fixed-width field. The line
            // stays 240 characters long only while each value fits the width it replaces.
            header.Remove(0, 3).Insert(0, "341");
            header.Remove(142, 1).Insert(142, "2");
            header.Remove(143, 8).Insert(143, "16032024");

            // J segment fields: "J" at 13, the 44-character bar code at 17, the name padded to 30
            // at 61 and the due date at 91. Then the value at 99 and again at 152, the payment
            // date at 144, the number padded to 20 at 182 and the occurrence padded to 10 at 230.
            var j = new StringBuilder(new string(' ', 240));
            j.Remove(0, 3).Insert(0, "341");
            j.Remove(13, 1).Insert(13, "J");
            j.Remove(17, 44).Insert(17, titulo.CodigoBarras);
            j.Remove(61, 30).Insert(61, "FORNECEDOR".PadRight(30));
            j.Remove(91, 8).Insert(91, "10032024");
            j.Remove(99, 15).Insert(99, valor);
            j.Remove(144, 8).Insert(144, "15032024");
            j.Remove(152, 15).Insert(152, valor);
            j.Remove(182, 20).Insert(182, titulo.Numero.PadRight(20));
            j.Remove(230, 10).Insert(230, ocorrencia.PadRight(10));

            // Header and segment each end with a newline.
            File.WriteAllText(caminho, header + Environment.NewLine + j + Environment.NewLine);
            // The file is deleted in finally whether the load succeeds or throws.
            try
            {
                var titulos = new List<Jalritor.Boleto.Pagamento.Entidades.Retorno>();
                // The filters point the return reader at the file, bank number 341, the bank row
                // and the GUID, using the CNAB bank-integration import type.
                var retornos = new RetornosPagamento(new MV_Filtros
                {
                    TAB_Bancos = banco,
                    DiretorioArquivo = caminho,
                    NomeArquivo = Path.GetFileName(caminho),
                    NumeroBancoArquivo = 341,
                    IDGuid = arquivo,
                    TipoImportacao = TipoImportacao.IntegracoesBancariasCNAB
                }, db);
                // CarregaArquivo is the screen's path. CarregarArquivoNovoFormato fills titulos by
                // ref, and that list is not read here.
                if (pelaTela)
                    retornos.CarregaArquivo();
                else
                    retornos.CarregarArquivoNovoFormato(ref titulos);
            }
            finally
            {
                File.Delete(caminho);
            }
        }

        /// <summary>
        /// The value is written in cents, zero-padded to 15 digits: 150 becomes 000000000015000.
        /// The long cast drops any fraction of a cent.
        /// </summary>
        private static string ValorCnab(decimal valor) => ((long)(valor * 100)).ToString().PadLeft(15, '0');

        /// <summary>
        /// Creates the table an entity is mapped to, with the columns, types and key the model gives
        /// it, when it does not exist yet.
        /// </summary>
        private static void CriarTabela(DataBaseEntities db, Type entidade)
        {
            // The store (SSpace) model is read, so names and types are the database's, not the
            // classes'.
            var metadados = ((IObjectContextAdapter)db).ObjectContext.MetadataWorkspace;
            // The entity set is matched by its element type's name or its table name. Single fails
            // when none or several match.
            var conjunto = metadados.GetItems<EntityContainer>(DataSpace.SSpace).Single().BaseEntitySets.OfType<EntitySet>()
                .Single(s => s.ElementType.Name == entidade.Name || s.Table == entidade.Name);
            // The schema defaults to dbo and the table name to the set's name.
            string tabela = "[" + (conjunto.Schema ?? "dbo") + "].[" + (conjunto.Table ?? conjunto.Name) + "]";
            var chave = conjunto.ElementType.KeyMembers.Select(k => k.Name).ToList();

            var colunas = conjunto.ElementType.Properties.Select(p =>
            {
                // The store type name is kept as is when it already ends in (max). Otherwise a
                // fixed MaxLength comes first, then max length, then decimal and numeric get
                // precision and scale defaulting to 18 and 2, giving decimal(18,2).
                string tipo = p.TypeName;
                if (tipo.EndsWith("(max)")) { }
                else if (p.MaxLength.HasValue) tipo += "(" + p.MaxLength + ")";
                else if (p.IsMaxLength) tipo += "(max)";
                else if (tipo == "decimal" || tipo == "numeric") tipo += "(" + (p.Precision ?? 18) + "," + (p.Scale ?? 2) + ")";
                // Store-generated identity columns get IDENTITY(1,1), so SaveChanges can read back
                // the generated Cod.
                string identidade = p.IsStoreGeneratedIdentity ? " IDENTITY(1,1)" : "";
                return "[" + p.Name + "] " + tipo + identidade + (p.Nullable ? " NULL" : " NOT NULL");
            });

            // The key members form the primary key. The IF OBJECT_ID guard skips a table that
            // already exists, so the constructor can run again for every test.
            string sql = "IF OBJECT_ID('" + tabela + "') IS NULL CREATE TABLE " + tabela + " (" + string.Join(", ", colunas) +
                ", PRIMARY KEY (" + string.Join(", ", chave.Select(c => "[" + c + "]")) + "))";
            db.Database.ExecuteSqlCommand(sql);
        }
    }
}
