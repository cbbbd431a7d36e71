/*
 * Runs the collection remittance routine through RemessasRetornosApiTests.Executar. The bank
 * account's intermediary URL points at a FinnetStub, and the test then checks the files under
 * FinnetStub.Pasta and the rows the routine updated. Preparar writes everything a run needs and
 * returns the routine's Cod, passing back the title's and the bank's Cods through out parameters.
 * The two tests use separate mailboxes, CX01 and CX02, so the folders they check never mix. xUnit
 * makes a new instance for each test, so each test has its own FinnetStub, which Dispose releases.
 */
using System;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Xunit;

namespace Jalritor.ERP.Web.Tests
{
    /// <summary>
    /// Through the started host over HTTP, with the Finnet exchange service's stand-in as the bank's
    /// intermediary: the automatic routine of collection remittances sends its file to the bank's
    /// mailbox and marks what it sent.
    /// </summary>
    [Collection(ServidorApi.Colecao)]
    public class FinnetRemessaTests : IDisposable
    {
        readonly HttpClient client;
        readonly FinnetStub finnet = new FinnetStub();

        public FinnetRemessaTests(ServidorApi servidor) { client = servidor.Host.Client; }

        public void Dispose() => finnet.Dispose();

        /// <summary>
        /// A Banco do Brasil account reached through the stand-in with the given password, a
        /// registered boleto of it generated today for a customer with a billing city, and a remittance routine of that bank.
        /// </summary>
        int Preparar(string caixaPostal, string senha, out int titulo, out int banco)
        {
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                // The change goes to the tracked settings row and is saved by the first
                // SaveChanges below.
                db.Set<TAB_ConfiguradorGeral>().Single().HabilitarGeracaoArquivosRemessaRetornoBancarioNovoFormato = true;
                // BBSequenciaArquivo 41 and IntermediadorPagamentoSequencialCobranca 7 are the
                // counters the successful run is expected to raise to 42 and 8.
                var bb = db.TAB_Bancos.Add(new TAB_Bancos { Descricao = "BB via Finnet", NumeroBanco = 1, Agencia = "1234", DigitoAgencia = "5", Conta = "56789", DigitoConta = "0",
                    CNPJCedente = "12345678000195", DescricaoCedente = "Agro Loja", BBLayout = "400", BBCarteira = "17", BBConvenio = "3128557", BBCodigoCedente = "123456", BBSequenciaArquivo = 41,
                    IntermediadorPagamento = TipoDeIntermediadorPagamento.Finnet, IntermediadorPagamentoUrl = finnet.Url, IntermediadorPagamentoUsuario = FinnetStub.Usuario,
                    IntermediadorPagamentoSenha = senha, IntermediadorPagamentoCaixaPostal = caixaPostal, IntermediadorPagamentoSequencialCobranca = 7 });
                // Saved before the document type and the boleto so its generated Cod can be
                // referenced by them.
                var cliente = db.TAB_Clientes.Add(new TAB_Clientes { Descricao = "Cliente da Remessa Finnet", CPF = "39053344705", TipoPessoa = false, Cliente = true, Ativo = true });
                db.SaveChanges();
                // The row is inserted in raw SQL, and SCOPE_IDENTITY in the same batch returns its
                // new key.
                int tipoDocumento = db.Database.SqlQuery<int>("INSERT INTO TAB_FinanceiroTipoDocumentos (TipoLancamento, Tipo1, CodPlanoContas1, CodPlanoContas1CP) VALUES ('R', 'C', 41, 42); SELECT CAST(SCOPE_IDENTITY() AS int)").Single();
                // The title is unpaid, due in 30 days and tied to this bank and document type. Its
                // NossoNumero is the text later searched for in the sent file.
                var boleto = db.TAB_FinanceiroTitulos.Add(new TAB_FinanceiroTitulos { Tipo = "R", Numero = "701", Sequencia = 1, CodEmpresas = BancoERP.CodEmpresa, CodClientes = cliente.Cod,
                    CodBancos = bb.Cod, CodFinanceiroTipoDocumentos = tipoDocumento, Boleto = 1, Registro = "C", FormaPagamento = "B", NossoNumero = "31285570000000701", Valor = 150m, ValorPago = 0,
                    DataEmissao = DateTime.Today, DataVencimento = DateTime.Today.AddDays(30), DataProgramacao = DateTime.Today.AddDays(30) });
                // The routine's bank and company links are added to its child collections, so one
                // SaveChanges stores all three.
                var rotina = new TAB_RotinasAutomaticasIntegracaoRemessasRetornos { Descricao = "Remessa BB", TipoIntegracao = RotinasAutomaticasTipoIntegracao.Remessa, FinalidadeIntegracao = RotinasAutomaticasFinalidadeIntegracao.Cobranca,
                    DataBase = DateTime.Today, ExpressaoCrontab = "0 7 * * *", NaoEnviarAvisoFalha = true };
                rotina.TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos.Add(new TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos { CodBancos = bb.Cod });
                rotina.TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas.Add(new TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas { CodEmpresas = BancoERP.CodEmpresa });
                db.TAB_RotinasAutomaticasIntegracaoRemessasRetornos.Add(rotina);
                db.SaveChanges();
                // Set by SQL with the server's GETDATE after the save, so the boleto carries
                // today's generation date.
                db.Database.ExecuteSqlCommand("UPDATE TAB_FinanceiroTitulos SET BoletoDataGeracao = GETDATE() WHERE Cod = @cod", new SqlParameter("@cod", boleto.Cod));
                // The customer's billing city, which the remittance's query joins
                db.Database.ExecuteSqlCommand("UPDATE TAB_Clientes SET CodCidadesPagamento = (SELECT MIN(Cod) FROM TAB_Cidades) WHERE Cod = @cli", new SqlParameter("@cli", cliente.Cod));
                titulo = boleto.Cod;
                banco = bb.Cod;
                return rotina.Cod;
            }
        }

        [Fact]
        public void Remittance_SendsItsFileToTheMailbox_AndMarksTheTitleAndTheBank()
        {
            // Mailbox CX01 with FinnetStub's correct password.
            int rotina = Preparar("CX01", FinnetStub.Senha, out int titulo, out int banco);

            Assert.Equal(HttpStatusCode.OK, RemessasRetornosApiTests.Executar(client, rotina).StatusCode);

            // Single requires exactly one file in CX01/enviados.
            string arquivo = Directory.GetFiles(Path.Combine(finnet.Pasta, "CX01", "enviados")).Single();
            Assert.StartsWith("COB.001.", Path.GetFileName(arquivo));
            Assert.Contains("31285570000000701", File.ReadAllText(arquivo));
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                Assert.Equal((byte?)1, db.TAB_FinanceiroTitulos.Find(titulo).EnviadoBanco);
                var bb = db.TAB_Bancos.Find(banco);
                // One run advances both counters by one: 41 → 42 and 7 → 8.
                Assert.Equal(new int?[] { 42, 8 }, new[] { bb.BBSequenciaArquivo, bb.IntermediadorPagamentoSequencialCobranca });
                // The title's occurrence row names the file that was sent.
                Assert.Contains(Path.GetFileName(arquivo), db.TAB_FinanceiroOcorrencias.Single(o => o.CodFinanceiroTitulos == titulo).Ocorrencia);
            }
        }

        [Fact]
        public void Remittance_WrongPassword_EndsInTheAuthenticationMessage_AndMarksNothing()
        {
            // Wrong password into mailbox CX02; the bank's Cod is not needed here.
            int rotina = Preparar("CX02", "errada", out int titulo, out _);

            var resposta = RemessasRetornosApiTests.Executar(client, rotina);

            // The authentication failure reaches the caller as a 500 with its message in the body.
            Assert.Equal(HttpStatusCode.InternalServerError, resposta.StatusCode);
            Assert.Contains("Falha na autenticação", resposta.Content.ReadAsStringAsync().Result);
            // The absence of a CX02 folder shows nothing reached the mailbox.
            Assert.False(Directory.Exists(Path.Combine(finnet.Pasta, "CX02")));
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
                Assert.Null(db.TAB_FinanceiroTitulos.Find(titulo).EnviadoBanco);
        }
    }
}
