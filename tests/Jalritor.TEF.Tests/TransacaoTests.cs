/*
 * Checks the file exchange between Transacao and a TEF manager played by a background task. The
 * library writes a request file; the task reads it, removes it, writes a status file and then
 * writes the answer. Each test starts the task before calling the library, so the task is already
 * waiting. Afterwards the test reads the request text from the task's Result to check what the
 * library wrote. The answers cover an approved sale, the network and brand fields, a refused sale,
 * and a confirmation that needs no answer file.
 */
using System;
using System.IO;
using System.Threading;
using System.Threading.Tasks;
using Jalritor.TEF;
using Xunit;

namespace Jalritor.TEF.Tests
{
    /// <summary>
    /// The test plays the TEF manager ("gerenciador padrão"): it picks up REQ\IntPos.001 and answers
    /// with RESP\IntPos.STS and RESP\IntPos.001, using the same path strings the library builds.
    /// </summary>
    public class TransacaoTests : IDisposable
    {
        /// <summary>
        /// Each test instance gets a fresh folder; the constructor adds the REQ and RESP subfolders
        /// that the exchange uses.
        /// </summary>
        private readonly string _diretorio = Path.Combine(Path.GetTempPath(), "tef_" + Guid.NewGuid().ToString("N"));

        public TransacaoTests()
        {
            Directory.CreateDirectory(Path.Combine(_diretorio, "REQ"));
            Directory.CreateDirectory(Path.Combine(_diretorio, "RESP"));
        }

        public void Dispose()
        {
            // A folder still in use is left behind instead of failing the test.
            try { Directory.Delete(_diretorio, true); } catch (IOException) { }
        }

        private string Requisicao => _diretorio + @"\REQ\IntPos.001";
        private string Status => _diretorio + @"\RESP\IntPos.STS";
        private string Resposta => _diretorio + @"\RESP\IntPos.001";

        /// <summary>Waits for the request, keeps its text, and answers it.</summary>
        private Task<string> Gerenciador(string resposta)
        {
            // Polls every 50 ms for up to 10 seconds and returns null if no request arrives, which
            // the tests catch with NotNull or when reading the text. The 100 ms pause before
            // reading gives the library time to finish writing the request. The request is deleted
            // before answering, and the status file is written before the answer. The answer is
            // skipped when resposta is null.
            return Task.Run(() =>
            {
                var limite = DateTime.Now.AddSeconds(10);
                while (!File.Exists(Requisicao))
                {
                    if (DateTime.Now > limite) return null;
                    Thread.Sleep(50);
                }
                Thread.Sleep(100);
                var pedido = File.ReadAllText(Requisicao);
                File.Delete(Requisicao);
                File.WriteAllText(Status, "000-000 = CRT\r\n");
                if (resposta != null) File.WriteAllText(Resposta, resposta);
                return pedido;
            });
        }

        [Fact]
        public void VendaEscreveRequisicaoELeResposta()
        {
            // Each field is a "NNN-NNN = value" line, and the list ends with 999-999 = 0. The
            // amount 10.50 travels as 1050 in field 003. Field 022 holds the date as ddMMyyyy and
            // field 023 the time as HHmmss, and DataTransacao combines the two. The 029 lines are
            // receipt text, which FirstVia is expected to contain.
            var resposta = string.Join("\r\n",
                "000-000 = CRT", "001-000 = 0", "002-000 = 123", "003-000 = 1050", "009-000 = 0",
                "010-000 = REDE", "011-000 = 20", "012-000 = 998877", "018-000 = 0",
                "022-000 = 14122026", "023-000 = 153045", "027-000 = FIN123",
                "028-000 = 2", "029-001 = \"COMPROVANTE\"", "029-002 = \"VALOR 10,50\"",
                "030-000 = APROVADA", "999-999 = 0", "");
            var gerenciador = Gerenciador(resposta);

            var retorno = new Transacao(_diretorio, Enumerados.TipoTEF.Outros).Venda(10.50m, "123", false);

            // Result blocks until the task has answered, so the request text is complete here.
            var pedido = gerenciador.Result;
            Assert.Contains("000-000 = CRT", pedido);
            Assert.Contains("002-000 = 123", pedido);
            Assert.Contains("003-000 = 1050", pedido);
            Assert.Contains("999-999 = 0", pedido);

            Assert.Equal("998877", retorno.NSUCartao);
            Assert.Equal("FIN123", retorno.CodigoFinalizacaoTransacaoCartao);
            Assert.Equal("REDE", retorno.RedeArquirente);
            Assert.Equal(Enumerados.TipoCartao.Debito, retorno.TipoCartao);
            Assert.Equal(new DateTime(2026, 12, 14, 15, 30, 45), retorno.DataTransacao);
            Assert.Contains("VALOR 10,50", retorno.FirstVia);
        }

        [Fact]
        public void VendaSitefGuardaARedeEABandeira()
        {
            // This Sitef answer gives the network in 010-001 and the brand code in 010-003 instead
            // of in 010-000.
            var gerenciador = Gerenciador(string.Join("\r\n",
                "000-000 = CRT", "001-000 = 1", "002-000 = 123", "003-000 = 1050", "009-000 = 0",
                "010-001 = REDECARD", "010-003 = 00001", "012-000 = 998877", "022-000 = 14122026",
                "023-000 = 153045", "027-000 = FIN123", "030-000 = APROVADA", "999-999 = 0", ""));

            // The Sitef type takes the company CNPJ as a third argument; SitefExigeCnpjDaEmpresa
            // shows that the constructor throws without it.
            var retorno = new Transacao(_diretorio, Enumerados.TipoTEF.Sitef, "61.099.008/0001-41").Venda(10.50m, "123", false);

            Assert.NotNull(gerenciador.Result);
            Assert.Equal("REDECARD", retorno.RedeArquirente);
            Assert.Equal("00001", retorno.CodigoBandeira);
        }

        [Fact]
        public void VendaRecusadaLevaStatusEMensagemAoErro()
        {
            // A status of 5 in field 009 with a message in field 030 makes Venda throw an
            // Exception whose message joins the two as "5 - TRANSACAO NEGADA".
            var gerenciador = Gerenciador("000-000 = CRT\r\n009-000 = 5\r\n030-000 = TRANSACAO NEGADA\r\n999-999 = 0\r\n");

            var erro = Assert.Throws<Exception>(() => new Transacao(_diretorio, Enumerados.TipoTEF.Outros).Venda(5m, "77", false));

            Assert.NotNull(gerenciador.Result);
            Assert.Equal("5 - TRANSACAO NEGADA", erro.Message);
        }

        [Fact]
        public void ConfirmacaoEscreveCNFComOsDadosDaVenda()
        {
            // With null there is no answer file, so the confirmation receives only the status
            // file.
            var gerenciador = Gerenciador(null);

            // The network, NSU and finalisation code given here are expected back in fields 010,
            // 012 and 027 of the CNF request.
            var confirmada = new Transacao(_diretorio, Enumerados.TipoTEF.Auttar_Getnet)
                .ConfirmacaoVenda("FIN123", "123", "REDE", "998877", "55", false);

            var pedido = gerenciador.Result;
            Assert.True(confirmada);
            Assert.Contains("000-000 = CNF", pedido);
            Assert.Contains("010-000 = REDE", pedido);
            Assert.Contains("012-000 = 998877", pedido);
            Assert.Contains("027-000 = FIN123", pedido);
        }

        [Fact]
        public void SitefExigeCnpjDaEmpresa()
        {
            Assert.Throws<Exception>(() => new Transacao(_diretorio, Enumerados.TipoTEF.Sitef));
        }
    }
}
