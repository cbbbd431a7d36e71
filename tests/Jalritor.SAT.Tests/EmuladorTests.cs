/*
 * Runs sales and cancellations end to end through the SAT driver in emulator mode and checks what
 * comes back. The checks cover the access key and its check digit, the totals, the authorised XML
 * read back into CFe, the saved file, the printed receipt and the cancellation receipt PDF. Every
 * test builds its configuration and sale from the same two helpers, so each test changes only what
 * it is about, such as the COFINS CST or the AC signature. The constructor moves the process into
 * a fresh temporary folder, and Dispose moves it back and removes the folder.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using Jalritor.NF_e.Entidade;
using Jalritor.SAT;
using Jalritor.SAT.Entidades;
using Jalritor.SAT.Schemas.CFeRecepcao;
using Xunit;

namespace Jalritor.SAT.Tests
{
    /// <summary>
    /// A sale and its cancellation through the Emulador driver (the SAT emulator library stand-in).
    /// The CF-e files are saved under the current directory, so each test runs in a folder of its own.
    /// </summary>
    public class EmuladorTests : IDisposable
    {
        /// <summary>
        /// This is kept so Dispose can restore the working directory, because the current directory
        /// belongs to the whole process and not to one test.
        /// </summary>
        private readonly string _pastaAnterior = Directory.GetCurrentDirectory();
        /// <summary>
        /// A new GUID per test instance gives each test a folder that no other test uses.
        /// </summary>
        private readonly string _pasta = Path.Combine(Path.GetTempPath(), "sat_" + Guid.NewGuid().ToString("N"));

        public EmuladorTests()
        {
            Directory.CreateDirectory(_pasta);
            Directory.SetCurrentDirectory(_pasta);
        }

        public void Dispose()
        {
            Directory.SetCurrentDirectory(_pastaAnterior);
            // A folder that cannot be deleted is left behind instead of failing the test.
            try { Directory.Delete(_pasta, true); } catch (IOException) { }
        }

        /// <summary>
        /// These are the settings every sale and cancellation need in emulator mode. A test that
        /// varies one of them takes a fresh copy from here and changes it.
        /// </summary>
        private static ConfiguracaoSat Configuracao() => new ConfiguracaoSat
        {
            ModeloSat = ModeloSat.Emulador,
            CodigoAtivacao = "123456789",
            AssinaturaAC = "SGR-SAT SISTEMA DE GESTAO E RETAGUARDA DO SAT",
            NumeroCaixa = "001"
        };

        /// <summary>
        /// The CNPJ and state registration are given with punctuation, and VendaEmitidaECancelada
        /// expects the CNPJ in the CF-e as digits only. The item carries only quantity and unit
        /// price: 2 × 10.5 = 21, which matches the one payment.
        /// </summary>
        private static NFe Venda()
        {
            var nfe = new NFe
            {
                Emit_CNPJ = "61.099.008/0001-41",
                Emit_InscricaoEstadual = "111.111.111.111",
                Emit_InscricaoMunicipal = "",
                Dest_CPF = "",
                Dest_CNPJ = ""
            };
            nfe.ListaItens.Add(new NFeItem
            {
                NumeroSequencialItem = 1, Prod_Codigo = "7", Prod_Descricao = "ARROZ TIPO 1 5KG", Prod_NCM = "10063021",
                Prod_CFOP = 5102, Prod_UnidadeComercial = "UN", Prod_QuantidadeComercial = 2m, Prod_ValorUnitario = 10.5m,
                Prod_IcmsOrig = 0, Prod_IcmsCst = 102, Prod_PisCst = 49, Prod_CofinsCst = 49
            });
            nfe.ListaFormasPagamento.Add(new NFeFormaPagamento { FormaPagamento = 1, Valor = 21m });
            return nfe;
        }

        /// <summary>
        /// Modulus 11 check of the access key. The first 43 digits are weighted 2 to 9 from the
        /// right, restarting at 2 after 9. The 44th digit must equal 11 minus the remainder, or 0
        /// when that result is 10 or 11. Example: a sum of 105 leaves 6, so the digit must be 5; a
        /// sum of 100 leaves 1, giving 10, so the digit must be 0.
        /// </summary>
        private static bool DigitoVerificadorConfere(string chave)
        {
            int soma = 0, peso = 2;
            for (int i = 42; i >= 0; i--) { soma += (chave[i] - '0') * peso; peso = peso == 9 ? 2 : peso + 1; }
            int dv = 11 - soma % 11;
            return chave[43] - '0' == (dv >= 10 ? 0 : dv);
        }

        [Fact]
        public void VendaEmitidaECancelada()
        {
            var nfe = Venda();
            var venda = new EnviarVenda().Enviar(nfe, Configuracao());

            Assert.True(venda.Autorizado, venda.CodigoRetorno + " " + venda.Mensagem);
            // The key is "CFe" followed by 44 digits; Substring(3) on the next line drops the
            // prefix before the digit check.
            Assert.Matches("^CFe[0-9]{44}$", venda.ChaveConsulta);
            Assert.True(DigitoVerificadorConfere(venda.ChaveConsulta.Substring(3)));
            // The driver writes the key back into the note it was given, prefix included.
            Assert.Equal(venda.ChaveConsulta, nfe.Ide_ChaveAcessoNFe);
            Assert.Equal("21.00", venda.ValorTotalCFe);
            // 344 characters is the Base64 length of 256 bytes: 4 × ceil(256 / 3) = 344.
            Assert.Equal(344, venda.AssinaturaQrCode.Length);

            // Reading the authorised XML back into the schema class checks that it parses as CFe,
            // not only the values asserted below.
            var cfe = Jalritor.NF_e.UtilNFe.Serializacao.XMLParaClasse<CFe>(venda.XmlAutorizado);
            Assert.Equal("61099008000141", cfe.infCFe.emit.CNPJ);
            Assert.Equal("001", cfe.infCFe.ide.numeroCaixa);
            Assert.False(string.IsNullOrEmpty(cfe.infCFe.ide.nCFe));
            Assert.Equal("ARROZ TIPO 1 5KG", cfe.infCFe.det.Single().prod.xProd);
            // The file is named after the key and may sit in any subfolder of the test folder.
            Assert.True(Directory.GetFiles(_pasta, venda.ChaveConsulta + ".xml", SearchOption.AllDirectories).Any());

            var cancelamento = new CancelarVenda().Cancelar(venda.ChaveConsulta, Configuracao());

            Assert.True(cancelamento.cancelado, cancelamento.CodigoRetorno + " " + cancelamento.Mensagem);
            // The cancellation XML names the cancelled sale's key, while the cancellation itself
            // gets a key of its own.
            Assert.Contains("chCanc='" + venda.ChaveConsulta + "'", cancelamento.XmlAutorizado);
            Assert.NotEqual(venda.ChaveConsulta, cancelamento.ChaveConsulta);

            // ISO-8859-1 maps each byte to one character, so the PDF header and its text can be
            // searched as a string.
            var extrato = Encoding.GetEncoding("ISO-8859-1").GetString(new ExtratoCancelamentoCfe(nfe, cancelamento).RetornaBytes());
            Assert.StartsWith("%PDF", extrato);
            Assert.Contains("dts_cancelamento", extrato);
        }

        /// <summary>
        /// The CF-e receipt of an authorised sale on the note's printer (NomeImpressora), the CUPS
        /// printer PDF.
        /// </summary>
        [Fact]
        public void VendaImpressaNaImpressora()
        {
            var nfe = Venda();
            var venda = new EnviarVenda().Enviar(nfe, Configuracao());
            Assert.True(venda.Autorizado, venda.CodigoRetorno + " " + venda.Mensagem);
            // The printer name is set only after the sale, so only the printing step uses it.
            nfe.NomeImpressora = "PDF";

            // ImpressoraPdf.Impresso runs the printing and returns the text that came out on the
            // PDF printer.
            var texto = Jalritor.NF_e.Tests.ImpressoraPdf.Impresso(() => new ImpressaoCfe.Impressao().ImprimirCfe(nfe));

            Assert.Contains("| 7 | 0001 00000007 ARROZ TIPO 1 5KG | | 2 | UN | 10,5 |", texto);
            Assert.Contains("| Dinheiro | 21,00", texto);
        }

        /// <summary>COFINS taxed per unit of quantity goes with its amount per unit.</summary>
        [Fact]
        public void CofinsPorQuantidadeLevaOValorPorUnidade()
        {
            var nfe = Venda();
            var item = nfe.ListaItens.Single();
            // The XML must carry a COFINSQtde group with the base quantity and the amount per
            // unit, each with four decimals; the pattern accepts either a point or a comma as the
            // separator.
            item.Prod_CofinsCst = 3;
            item.Prod_CofinsQ_QuantBCProd = 2m;
            item.Prod_CofinsQ_ValorAliProd = 0.5m;

            var venda = new EnviarVenda().Enviar(nfe, Configuracao());

            Assert.True(venda.Autorizado, venda.CodigoRetorno + " " + venda.Mensagem);
            Assert.Matches("<COFINSQtde><CST>03</CST><qBCProd>2[.,]0000</qBCProd><vAliqProd>0[.,]5000</vAliqProd>", venda.XmlAutorizado);
        }

        [Fact]
        public void CancelamentoDeOutroCupomRecusado()
        {
            var venda = new EnviarVenda().Enviar(Venda(), Configuracao());
            Assert.True(venda.Autorizado);
            // A second sale is issued after the first, and the test expects the first sale's
            // cancellation to be refused once another sale has followed it.
            new EnviarVenda().Enviar(Venda(), Configuracao());

            var cancelamento = new CancelarVenda().Cancelar(venda.ChaveConsulta, Configuracao());

            Assert.False(cancelamento.cancelado);
        }

        [Fact]
        public void VendaSemAssinaturaDoACRejeitada()
        {
            var configuracao = Configuracao();
            // An empty AC signature must end in a rejection flagged as an AC signature error, not
            // in an authorisation.
            configuracao.AssinaturaAC = "";

            var venda = new EnviarVenda().Enviar(Venda(), configuracao);

            Assert.False(venda.Autorizado);
            Assert.True(venda.ErroAssinaturaAC);
        }
    }
}
