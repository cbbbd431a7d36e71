/*
 * Runs the automatic payments-return routine end to end and checks what it leaves in the database.
 * One context sets up a Finnet bank, two supplier payables and a return routine tied to that bank,
 * and keeps their codes. The test then writes a CNAB 240 return into the bank's mailbox folder
 * under the Finnet process's data folder and runs the routine twice through
 * RemessasRetornosApiTests.Executar, the second time with the same file written again. A second
 * context then checks that each payable has exactly one imported return row and one payment row.
 */
using System;
using System.Collections.Generic;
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
    /// Through the started host over HTTP, with the Finnet stand-in as the exchange service: the automatic
    /// routine of payments returns receives the bank's CNAB 240 return from the bank's mailbox, imports it,
    /// confirms it and settles the payables it paid through this system's api/Financeiro.
    /// </summary>
    [Collection(ServidorApi.Colecao)]
    public class FinnetRetornoPagamentosTests
    {
        readonly HttpClient client;

        public FinnetRetornoPagamentosTests(ServidorApi servidor) { client = servidor.Host.Client; }

        [Fact]
        public void PaymentsReturn_FromTheMailbox_IsImportedConfirmedAndSettlesEachPaidTitleOnce()
        {
            // The J segments below repeat these strings, and they are also each payable's
            // CodigoBarras, so each return line and its title share the same barcode.
            string[] barras = { "00191000000000001500000001234567890000000017", "00191000000000002700000009876543210000000027" };
            // The return writes these in cents over 15 digits: 150 becomes 15000, written as
            // 000000000015000.
            decimal[] valores = { 150m, 270m };
            using (var finnet = new FinnetStub())
            {
                int rotina, banco;
                List<int> titulos;
                using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
                {
                    // Single() requires exactly one configurator row; the new remittance and
                    // return format is switched on before the routine runs.
                    db.Set<TAB_ConfiguradorGeral>().Single().HabilitarGeracaoArquivosRemessaRetornoBancarioNovoFormato = true;
                    // The routine communication row is only added when none exists; it points at
                    // this host's base address and the routines' token.
                    if (!db.TAB_RotinasAutomaticas.Any())
                        db.TAB_RotinasAutomaticas.Add(new TAB_RotinasAutomaticas { UrlComunicacao = client.BaseAddress.ToString(), CodTokenAPI = db.TAB_TokenAPI.Single(t => t.Token == BancoERP.TokenRotinas).Cod });
                    // The mailbox name set here must match the folder created under finnet.Pasta
                    // below, where the return file is written.
                    var bb = db.TAB_Bancos.Add(new TAB_Bancos { Descricao = "Banco do Brasil Pagamentos", NumeroBanco = 1, Agencia = "1234", Conta = "44017", DigitoConta = "3", IntermediadorPagamento = TipoDeIntermediadorPagamento.Finnet,
                        IntermediadorPagamentoUrl = finnet.Url, IntermediadorPagamentoUsuario = FinnetStub.Usuario, IntermediadorPagamentoSenha = FinnetStub.Senha, IntermediadorPagamentoCaixaPostal = "AGRO44" });
                    var fornecedor = db.TAB_Clientes.Add(new TAB_Clientes { Descricao = "Sementes Sul Ltda", CNPJ = "98765432000110", TipoPessoa = true, Fornecedor = true, Ativo = true });
                    // This save assigns bb.Cod and fornecedor.Cod, which the payables and the
                    // routine's bank link use next.
                    db.SaveChanges();
                    // The suppliers' boletos the payments remittance sent, each payable known by its barcode
                    var lista = barras.Select((b, i) => db.TAB_FinanceiroTitulos.Add(new TAB_FinanceiroTitulos { Tipo = "P", Numero = "440" + i, Sequencia = 1, CodEmpresas = BancoERP.CodEmpresa, CodClientes = fornecedor.Cod, CodBancos = bb.Cod,
                        CodigoBarras = b, Valor = valores[i], ValorPago = 0, DataEmissao = new DateTime(2026, 11, 10), DataVencimento = new DateTime(2026, 12, 10), DataProgramacao = new DateTime(2026, 12, 10) })).ToList();
                    var retorno = new TAB_RotinasAutomaticasIntegracaoRemessasRetornos { Descricao = "Retornos de pagamentos Finnet", TipoIntegracao = RotinasAutomaticasTipoIntegracao.Retorno, FinalidadeIntegracao = RotinasAutomaticasFinalidadeIntegracao.Pagamentos,
                        FazerBaixaLiquidacaoTitulos = true, ExpressaoCrontab = "0 7 * * *", NaoEnviarAvisoFalha = true };
                    // This associates the routine with the bank just created; the routine reads
                    // returns only for banks linked this way.
                    retorno.TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos.Add(new TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos { CodBancos = bb.Cod });
                    db.TAB_RotinasAutomaticasIntegracaoRemessasRetornos.Add(retorno);
                    db.SaveChanges();
                    // lista was materialised by ToList, so every Add ran, and SaveChanges has now
                    // assigned the codes kept for the second context.
                    titulos = lista.Select(t => t.Cod).ToList();
                    rotina = retorno.Cod;
                    banco = bb.Cod;
                }

                // The bank's CNAB 240 return: file and batch headers, a J segment paying each boleto on 08/12/2026 (occurrence 00), trailers
                string Linha(string s) => s.PadRight(240);
                // Each line is padded to 240 columns. In the file header, the character after the
                // first 142 columns and the 8 digits that follow are set.
                var linhas = new List<string> { Linha("00100000".PadRight(142) + "2" + "08122026"), Linha("00100011C2030") };
                // Per boleto: sequence (i+1 as 00001), the barcode, the payee padded to 30, due
                // date, nominal cents, 30 zeros, payment date, paid cents, 15 zeros, and the
                // title's number ("4400" or "4401") padded to 40.
                linhas.AddRange(barras.Select((b, i) => Linha("00100013" + (i + 1).ToString("00000") + "J 00" + b + "SEMENTES SUL LTDA".PadRight(30) + "10122026" + (valores[i] * 100).ToString("000000000000000") +
                    new string('0', 30) + "08122026" + (valores[i] * 100).ToString("000000000000000") + new string('0', 15) + ("440" + i).PadRight(40) + "09      00")));
                linhas.AddRange(new[] { Linha("00100015"), Linha("00199999") });
                // The file is placed in the mailbox folder that matches
                // IntermediadorPagamentoCaixaPostal.
                string caixa = Path.Combine(finnet.Pasta, "AGRO44"), arquivo = Path.Combine(caixa, "PGF.001.440173.RET");
                Directory.CreateDirectory(caixa);
                File.WriteAllLines(arquivo, linhas);

                Assert.Equal(HttpStatusCode.OK, RemessasRetornosApiTests.Executar(client, rotina).StatusCode);
                // After the first run the file has left the mailbox and sits in its baixados
                // subfolder.
                Assert.False(File.Exists(arquivo));
                Assert.True(File.Exists(Path.Combine(caixa, "baixados", "PGF.001.440173.RET")));
                // The bank sends the same return again
                File.WriteAllLines(arquivo, linhas);
                Assert.Equal(HttpStatusCode.OK, RemessasRetornosApiTests.Executar(client, rotina).StatusCode);

                using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
                {
                    var importados = db.TAB_FinanceiroTitulosPagamentosRetornos.Where(r => r.CodBancos == banco).OrderBy(r => r.CodFinanceiroTitulos).ToList();
                    // Comparing the whole sequence proves there are exactly two rows, one per
                    // title, even after two runs.
                    Assert.Equal(titulos.Cast<int?>(), importados.Select(r => r.CodFinanceiroTitulos));
                    Assert.Equal(new decimal?[] { 150m, 270m }, importados.Select(r => r.ValorPago));
                    var liquidados = db.TAB_FinanceiroTitulos.Where(t => titulos.Contains(t.Cod)).OrderBy(t => t.Cod).ToList();
                    Assert.Equal(new decimal?[] { 150m, 270m }, liquidados.Select(t => t.ValorPago));
                    // The settlement date comes from the payment date in the J segments, not from
                    // the due date.
                    Assert.All(liquidados, t => Assert.Equal(new DateTime(2026, 12, 8), t.DataPagamento));
                    // The ?? 0 lets the nullable foreign key be used with Contains; exactly one
                    // payment of the full value exists per title.
                    Assert.Equal(new decimal?[] { 150m, 270m }, db.TAB_FinanceiroTitulosPagamentos.Where(p => titulos.Contains(p.CodFinanceiroTitulos ?? 0)).OrderBy(p => p.CodFinanceiroTitulos).Select(p => p.Valor).ToList());
                }
                // The repeated file was also taken out of the mailbox.
                Assert.False(File.Exists(arquivo));
            }
        }
    }
}
