/*
 * Writes a CNAB 240 return file into a FinnetStub mailbox, runs the return routine twice through
 * RemessasRetornosApiTests.Executar, and checks that two titles were settled once each. The test
 * creates a bank, two titles of the customer with CPF 11122233344 and the routine. It then drops
 * the file, runs the routine, puts the moved file back and runs it again. Finally it reads the
 * imported return rows, the titles and their payments. A TAB_RotinasAutomaticas row holding the
 * host's address and BancoERP.TokenRotinas is added only when none exists.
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
    /// routine of bank returns receives a Banco do Brasil collection return from the bank's mailbox, imports
    /// it, confirms it and settles the paid titles through this system's api/Financeiro.
    /// </summary>
    [Collection(ServidorApi.Colecao)]
    public class FinnetRetornoCobrancaTests
    {
        /// <summary>
        /// Mailbox folder under FinnetStub.Pasta where the return file is dropped.
        /// </summary>
        const string CaixaPostal = "AGRO01";
        readonly HttpClient client;

        public FinnetRetornoCobrancaTests(ServidorApi servidor) { client = servidor.Host.Client; }

        /// <summary>
        /// A CNAB 240 return: per paid title a segment T (nosso número, document, due date, value) and a
        /// segment U (paid value, occurrence and credit dates of today), both of movement 06 (liquidação).
        /// </summary>
        static string Retorno(DateTime vencimento, params TAB_FinanceiroTitulos[] pagos)
        {
            // Today in ddMMyyyy, used in the file header and as both dates at the end of each U
            // segment.
            string hoje = DateTime.Today.ToString("ddMMyyyy");
            // File header and lot header lines; every line is padded to 240 characters when the
            // file is joined.
            var linhas = new List<string> { "00100000" + new string(' ', 134) + "2" + hoje, "00100011T01" };
            // The T and U segments share one running count: the first title gets 1 and 2, the
            // second 3 and 4.
            int seq = 0;
            foreach (var t in pagos)
            {
                // The value is in cents, padded to 15 digits: 275.5 → 27550 → 000000000027550. The
                // document is the company code in at least two digits, then the title number and
                // "01": company 1 with number 801 gives 0180101.
                string valor = ((long)(t.Valor * 100)).ToString("D15"), documento = $"{t.CodEmpresas:00}{t.Numero}01";
                // The nosso número drops its first three characters and is left-aligned in 20:
                // 00031285570000000801 → 31285570000000801. The document follows in 15, then the
                // due date and the value.
                linhas.Add($"00100013{++seq:D5}T 060123450000000770013 {t.NossoNumero.Substring(3),-20}7{documento,-15}{vencimento:ddMMyyyy}{valor}");
                // The U segment carries the value twice after 60 zeros, then 30 zeros and today's
                // date twice.
                linhas.Add($"00100013{++seq:D5}U 06{new string('0', 60)}{valor}{valor}{new string('0', 30)}{hoje}{hoje}");
            }
            // Lot trailer, then file trailer.
            linhas.Add("00100015");
            linhas.Add("00199999");
            // Each line is padded right to 240 characters and the lines are joined with CRLF, with
            // one more CRLF after the last.
            return string.Join("\r\n", linhas.Select(l => l.PadRight(240))) + "\r\n";
        }

        [Fact]
        public void RetornoFinnet_TwoPaidTitles_AreImportedConfirmedAndSettledOnce()
        {
            // A FinnetStub for this test alone, disposed when the using ends.
            using (var finnet = new FinnetStub())
            {
                DateTime vencimento = DateTime.Today.AddDays(10);
                List<TAB_FinanceiroTitulos> titulos;
                int rotina;
                using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
                {
                    db.Set<TAB_ConfiguradorGeral>().Single().HabilitarGeracaoArquivosRemessaRetornoBancarioNovoFormato = true;
                    // The routines' callback address and token are written only when no row
                    // exists, so a row from an earlier test is kept.
                    if (!db.TAB_RotinasAutomaticas.Any())
                        db.TAB_RotinasAutomaticas.Add(new TAB_RotinasAutomaticas { UrlComunicacao = client.BaseAddress.ToString(), CodTokenAPI = db.TAB_TokenAPI.Single(t => t.Token == BancoERP.TokenRotinas).Cod });
                    var bb = db.TAB_Bancos.Add(new TAB_Bancos { Descricao = "Banco do Brasil Finnet", NumeroBanco = 1, TipoComunicacao = TipoComunicacao.ArquivoCNAB, IntermediadorPagamento = TipoDeIntermediadorPagamento.Finnet,
                        IntermediadorPagamentoUrl = finnet.Url, IntermediadorPagamentoUsuario = FinnetStub.Usuario, IntermediadorPagamentoSenha = FinnetStub.Senha, IntermediadorPagamentoCaixaPostal = CaixaPostal,
                        BBConvenio = "3128557", Agencia = "1234", Conta = "77001", DigitoConta = "3" });
                    db.SaveChanges();
                    // The farm BancoERP stores, found by its CPF.
                    int cliente = db.TAB_Clientes.Single(c => c.CPF == "11122233344").Cod;
                    // Titles 801 (150) and 802 (275.5). Each nosso número is the fixed prefix plus
                    // the number padded to four digits, so "801" becomes "0003128557000000" +
                    // "0801".
                    titulos = new[] { ("801", 150m), ("802", 275.5m) }.Select(n => db.TAB_FinanceiroTitulos.Add(new TAB_FinanceiroTitulos { Tipo = "R", Numero = n.Item1, Sequencia = 1, CodEmpresas = BancoERP.CodEmpresa, CodClientes = cliente, CodBancos = bb.Cod,
                        NossoNumero = "0003128557000000" + n.Item1.PadLeft(4, '0'), Valor = n.Item2, ValorPago = 0, DataEmissao = new DateTime(2026, 11, 1), DataVencimento = vencimento, DataProgramacao = vencimento })).ToList();
                    var r = new TAB_RotinasAutomaticasIntegracaoRemessasRetornos { Descricao = "Retornos Finnet", TipoIntegracao = RotinasAutomaticasTipoIntegracao.Retorno, FinalidadeIntegracao = RotinasAutomaticasFinalidadeIntegracao.Cobranca,
                        FazerBaixaLiquidacaoTitulos = true, ExpressaoCrontab = "0 7 * * *", NaoEnviarAvisoFalha = true };
                    r.TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos.Add(new TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos { CodBancos = bb.Cod });
                    db.TAB_RotinasAutomaticasIntegracaoRemessasRetornos.Add(r);
                    db.SaveChanges();
                    rotina = r.Cod;
                }
                // The bank's return in the mailbox, named after the account, then offered again after its confirmation
                string caixa = Path.Combine(finnet.Pasta, CaixaPostal), arquivo = Path.Combine(caixa, "COB.001.0000770013.RET");
                Directory.CreateDirectory(caixa);
                File.WriteAllText(arquivo, Retorno(vencimento, titulos.ToArray()));

                Assert.Equal(HttpStatusCode.OK, RemessasRetornosApiTests.Executar(client, rotina).StatusCode);
                // After the first run, the only file left under the mailbox is the one moved to
                // baixados.
                Assert.Equal(new[] { Path.Combine(caixa, "baixados", "COB.001.0000770013.RET") }, Directory.GetFiles(caixa, "*", SearchOption.AllDirectories));
                // The file is put back to check that a second run settles nothing again;
                // afterwards the copy at the root is gone as well.
                File.Copy(Path.Combine(caixa, "baixados", "COB.001.0000770013.RET"), arquivo);
                Assert.Equal(HttpStatusCode.OK, RemessasRetornosApiTests.Executar(client, rotina).StatusCode);
                Assert.False(File.Exists(arquivo));

                var codigos = titulos.Select(t => t.Cod).ToList();
                using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
                {
                    // The prefix is shared by the nosso números of 801 and 802 as written in the
                    // file, and ordering puts 150 before 275.5.
                    var retornos = db.TAB_FinanceiroTitulosCobrancasRetornos.Where(x => x.NossoNumero.StartsWith("312855700000008")).OrderBy(x => x.NossoNumero).ToList();
                    Assert.Equal(new[] { 150m, 275.5m }, retornos.Select(x => x.ValorPago));
                    // The stored name turns the file name's dots into underscores, except before
                    // the extension, and lowercases the extension.
                    Assert.All(retornos, x => Assert.Equal("COB_001_0000770013.ret", x.NomeArquivo));
                    var liquidados = db.TAB_FinanceiroTitulos.Where(t => codigos.Contains(t.Cod)).OrderBy(t => t.Cod).ToList();
                    // Both titles are fully paid, each with today as its payment date.
                    Assert.Equal(new decimal?[] { 150m, 275.5m }, liquidados.Select(t => t.ValorPago));
                    Assert.All(liquidados, t => Assert.Equal(DateTime.Today, t.DataPagamento));
                    // Exactly one payment per title, with its full value, shows the second run
                    // added no settlement.
                    Assert.Equal(new decimal?[] { 150m, 275.5m }, db.TAB_FinanceiroTitulosPagamentos.Where(p => codigos.Contains(p.CodFinanceiroTitulos ?? 0)).OrderBy(p => p.CodFinanceiroTitulos).Select(p => p.Valor).ToList());
                }
            }
        }
    }
}
