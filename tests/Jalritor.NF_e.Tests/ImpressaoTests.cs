/*
 * Tests the NFC-e DANFE rendered as PDF and text, printed through the CUPS queue named PDF, and
 * with product discounts hidden by a flag. It also tests the correction-letter report DacceNFe.
 * Each NFC-e test first runs the generator on the note and then builds the report from the same
 * note. pt-BR is set so amounts print with a decimal comma, as in 21,00.
 */
using System;
using System.Globalization;
using System.Text;
using Jalritor.NF_e.ImpressaoNFCe;
using Xunit;

namespace Jalritor.NF_e.Tests
{
    /// <summary>
    /// The DANFE NFC-e as PDF through the ReportViewer stand-in (the PDF printer option of the PDV).
    /// </summary>
    public class ImpressaoTests : IDisposable
    {
        private readonly CultureInfo _cultura = CultureInfo.CurrentCulture;

        public ImpressaoTests()
        {
            CultureInfo.CurrentCulture = new CultureInfo("pt-BR");
        }

        public void Dispose()
        {
            CultureInfo.CurrentCulture = _cultura;
        }

        [Fact]
        public void DanfeNFCeEmPDF()
        {
            var nota = NotaTeste.Nota("65");
            // The document this call returns is not kept. The report is then built from the note
            // that went through generation.
            new EnvioNFCe().GerarNFCe_4_00(nota, NotaTeste.Certificado());

            var relatorio = new ImpressaoPDF().Imprimir(nota, false, false);

            var pdf = relatorio.LocalReport.Render("PDF");
            // ISO-8859-1 maps every byte to exactly one character, so the binary PDF decodes
            // without loss. That allows plain searches for the PDF header and for uncompressed
            // text.
            var texto = Encoding.GetEncoding("ISO-8859-1").GetString(pdf);
            Assert.StartsWith("%PDF", texto);
            Assert.Contains("ARROZ TIPO 1 5KG", texto);
            Assert.Contains(nota.Ide_ChaveAcessoNFe + " | Dinheiro | 21,00", texto);
            // The expected text stops before the Ç, whose form in the PDF bytes need not match its
            // Latin-1 character.
            Assert.Contains("EMITIDA EM AMBIENTE DE HOMOLOGA", texto);
        }

        /// <summary>
        /// The DANFE NFC-e on the note's printer (NomeImpressora), the CUPS printer PDF.
        /// </summary>
        [Fact]
        public void DanfeNFCeNaImpressora()
        {
            var nota = NotaTeste.Nota("65");
            new EnvioNFCe().GerarNFCe_4_00(nota, NotaTeste.Certificado());
            // Pointing the note at the queue named PDF sends the job to the printer that
            // ImpressoraPdf watches.
            nota.NomeImpressora = "PDF";

            // Impresso waits for the queue to empty, extracts the new PDFs' text, and collapses
            // all whitespace to single spaces. That lets a whole item row match as one line.
            var texto = ImpressoraPdf.Impresso(() => new ImpressaoReportViewer().ImprimirNFCe(nota, false, "Consumidor"));

            Assert.Contains("ARROZ TIPO 1 5KG | 10063021 | 7 | | | 5102 | UN | 2 |", texto);
            Assert.Contains(nota.Ide_ChaveAcessoNFe + " | Dinheiro | 21,00", texto);
            Assert.Contains("EMITIDA EM AMBIENTE DE HOMOLOGAÇÃO", texto);
        }

        [Fact]
        public void DanfeNFCeSemDescontosDosProdutosQuandoConfigurado()
        {
            var nota = NotaTeste.Nota("65");
            new EnvioNFCe().GerarNFCe_4_00(nota, NotaTeste.Certificado());
            // The discount is set after generation, so only the printed report sees it.
            nota.ListaItens[0].Prod_ValorTotalDesconto = 1.37m;

            var comDesconto = Encoding.UTF8.GetString(new ImpressaoPDF().Imprimir(nota, false, false).LocalReport.Render("TEXT"));
            nota.NaoImprimirDescontosProdutosDanfeNfce = true;
            // The same note is rendered twice, and only the flag changes between the two renders.
            // 1,37 must appear in the first text and be absent from the second.
            var semDesconto = Encoding.UTF8.GetString(new ImpressaoPDF().Imprimir(nota, false, false).LocalReport.Render("TEXT"));

            Assert.Contains("1,37", comDesconto);
            Assert.DoesNotContain("1,37", semDesconto);
        }
    
        [Fact]
        public void DacceComTextoDaCorrecaoEDocumentosFormatados()
        {
            var nota = NotaTeste.Nota("55");
            // The access key, protocol and authorization time are set directly, because this test
            // does not run the generator.
            nota.Ide_ChaveAcessoNFe = "35260361099008000141550010000012341000012345";
            nota.Protocolo = "135260000000001";
            nota.DataHoraAutorizacao = "15/03/2026 10:05:00";

            var dacce = new DacceNFe(nota, "ONDE SE LE PESO 10 KG LEIA-SE 12 KG");
            var texto = Encoding.UTF8.GetString(dacce.GerarDacceNFe().LocalReport.Render("TEXT"));

            Assert.Contains("Layout: 1", texto);
            Assert.Contains("ONDE SE LE PESO 10 KG LEIA-SE 12 KG", texto);
            // The CNPJs are expected in masked form, with dots, slash and dash.
            Assert.Contains("61.099.008/0001-41", texto);
            Assert.Contains("10:05:00", texto);
            Assert.Contains("00.000.000/0001-91", texto);
            // This checks only that the barcode data is longer than 100 characters, not its exact
            // content.
            Assert.True(dacce.CarregarDadosNFE().CodBarra.Length > 100);
        }
}
}
