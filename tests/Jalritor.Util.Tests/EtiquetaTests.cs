/*
 * Checks that Impressao.GerarImpressao turns one fixed label into the output of each printer
 * model. The label has a text line with accents and a prefix, plus an EAN-13 barcode line. The
 * output is command text for the label languages, a PDF stream for ModeloImpressora.PDF, and HTML
 * when the second constructor argument is true. GerarImpressao returns object, so each test casts
 * it to what that mode produces. Every test takes a fresh list from Etiquetas(), so an edit such
 * as clearing a line's text stays inside that test.
 */
using System.Collections.Generic;
using System.IO;
using System.Text;
using Jalritor.Util.Etiqueta;
using Jalritor.Util.Etiqueta.Entidades;
using Xunit;

namespace Jalritor.Util.Tests
{
    public class EtiquetaTests
    {
        private static List<Etiqueta.Entidades.Etiqueta> Etiquetas()
        {
            return new List<Etiqueta.Entidades.Etiqueta>
            {
                new Etiqueta.Entidades.Etiqueta
                {
                    EtiquetaLinhas = new List<EtiquetaLinha>
                    {
                        new EtiquetaLinha { TipoDados = TipoDados.Texto, Texto = "Café Açúcar", TextoPrefixo = "Prod:", PosicaoVertical = 2, PosicaoHorizontal = 3, Fonte = 10 },
                        new EtiquetaLinha { TipoDados = TipoDados.CodigoBarra, Texto = "789123", CodigoBarrasTipo = CodigoBarrasTipo.EAN_13, CodigoBarrasAltura = 8, PosicaoVertical = 10, PosicaoHorizontal = 3 },
                    }
                }
            };
        }

        /// <summary>
        /// The expected text drops the accents ("Café Açúcar" becomes "Cafe Acucar") and joins the
        /// prefix with a space. The barcode "789123" is left-padded with zeros to 13 digits. Where
        /// coordinates appear, they are the line positions times eight: horizontal 3 gives 24,
        /// vertical 2 gives 16, vertical 10 gives 80, and barcode height 8 gives 64.
        /// </summary>
        [Theory]
        [InlineData(ModeloImpressora.Argox, "Prod: Cafe Acucar", "0000000789123")]
        [InlineData(ModeloImpressora.Zebra, "A24,16,0,4,1,1,N,\"Prod: Cafe Acucar\"", "B24,80,0,E30,2,5,64,B,\"0000000789123\"")]
        [InlineData(ModeloImpressora.ZetexTSPL, "TEXT 24,16,\"4\",0,1,1,\"Prod: Cafe Acucar\"", "BARCODE 24,80,\"EAN13\",64,1,0,2,4,\"0000000789123\"")]
        [InlineData(ModeloImpressora.ZetexWPL, "^FO24,16^A0N,28,28^FDProd: Cafe Acucar^FS", "^FO24,80^BY2^BEN,64,Y,N^FD0000000789123^FS")]
        [InlineData(ModeloImpressora.Datamax, "Prod: Cafe Acucar", "0000000789123")]
        public void GerarImpressao_WritesTheLabelInThePrinterLanguage(ModeloImpressora modelo, string texto, string codigoBarras)
        {
            var layout = new EtiquetaLayout { ModeloImpressora = modelo, Largura = 50, Altura = 30, QuantidadeEtiquetasLinha = 1 };

            var comandos = (string)new Impressao(layout, false).GerarImpressao(Etiquetas());

            Assert.Contains(texto, comandos);
            Assert.Contains(codigoBarras, comandos);
        }

        [Fact]
        public void GerarImpressao_Epl_CorrectsHeatAndSpeedOutOfRange()
        {
            // Temperatura 15 and Velocidade 0 are expected to come out as D7 and S3. The corrected
            // heat is also written back into the layout object itself, so the caller sees
            // Temperatura 7 afterwards.
            var layout = new EtiquetaLayout { ModeloImpressora = ModeloImpressora.Zebra, Largura = 50, Altura = 30, Temperatura = 15, Velocidade = 0 };

            var comandos = (string)new Impressao(layout, false).GerarImpressao(Etiquetas());

            Assert.Contains("D7", comandos);
            Assert.Contains("S3", comandos);
            Assert.Equal(7, layout.Temperatura);
        }

        [Fact]
        public void GerarImpressao_Epl_SkipsABarcodeLineWithoutText()
        {
            var layout = new EtiquetaLayout { ModeloImpressora = ModeloImpressora.Zebra, Largura = 50, Altura = 30, QuantidadeEtiquetasLinha = 1 };
            var etiquetas = Etiquetas();
            // Clearing the barcode's text should drop only its B command at 24,80, while the text
            // line is still printed.
            etiquetas[0].EtiquetaLinhas[1].Texto = null;

            var comandos = (string)new Impressao(layout, false).GerarImpressao(etiquetas);

            Assert.Contains("Prod: Cafe Acucar", comandos);
            Assert.DoesNotContain("B24,80", comandos);
        }

        [Fact]
        public void GerarImpressao_Tspl_PrintsEachRowOnce()
        {
            var layout = new EtiquetaLayout { ModeloImpressora = ModeloImpressora.ZetexTSPL, Largura = 50, Altura = 30, QuantidadeEtiquetasLinha = 3 };
            var etiquetas = new List<Etiqueta.Entidades.Etiqueta>();
            // Five labels at three per row make two rows, of three and two, so the TSPL print
            // command must appear twice. The number of split pieces minus one is the number of
            // occurrences.
            for (int i = 0; i < 5; i++) etiquetas.AddRange(Etiquetas());

            var comandos = (string)new Impressao(layout, false).GerarImpressao(etiquetas);

            Assert.Equal(2, comandos.Split(new[] { "PRINT 1,1" }, System.StringSplitOptions.None).Length - 1);
        }

        [Fact]
        public void GerarImpressao_Pdf_WritesAPdfDocument()
        {
            // A PDF layout also needs the sheet size and the number of labels per page.
            var layout = new EtiquetaLayout { ModeloImpressora = ModeloImpressora.PDF, Largura = 50, Altura = 30, QuantidadeEtiquetasLinha = 1,
                QuantidadeEtiquetasPorPagina = 1, FolhaLargura = 100, FolhaAltura = 60 };

            var pdf = ((MemoryStream)new Impressao(layout, false).GerarImpressao(Etiquetas())).ToArray();

            // Every PDF file starts with the ASCII bytes "%PDF".
            Assert.Equal("%PDF", Encoding.ASCII.GetString(pdf, 0, 4));
        }

        [Fact]
        public void GerarImpressao_Preview_ShowsTheLabelsWhateverThePrinter()
        {
            var layout = new EtiquetaLayout { ModeloImpressora = ModeloImpressora.Zebra, Largura = 50, Altura = 30, QuantidadeEtiquetasLinha = 2 };

            // With preview set to true, the Zebra model does not matter and HTML comes back, with
            // each label box sized from Largura and Altura in millimetres.
            var html = (string)new Impressao(layout, true).GerarImpressao(Etiquetas());

            Assert.Contains("width:50mm;height:30mm", html);
            Assert.Contains("Prod: Cafe Acucar", html);
            Assert.Contains("0000000789123", html);
        }
    }
}
