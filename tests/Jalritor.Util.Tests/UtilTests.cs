/*
 * Exercises assorted helpers: reading an enum option's text from an attribute, generating QR code
 * images, cleaning special characters in NF-e XML, and merging PDF pages two to a landscape sheet.
 */
using System.IO;
using Jalritor.Util.Mensagens;
using Xunit;

namespace Jalritor.Util.Tests
{
    public class UtilTests
    {
        [Fact]
        public void ObterInformacaoAdicional_ReadsTheOptionsExtraText()
        {
            Assert.StartsWith("A opção por Fora/Base Única", InformacaoAdicionalAttribute.ObterInformacaoAdicional(TipoCalculoDIFAL.PorForaBaseUnica));
            // A value without the attribute yields an empty string, not null.
            Assert.Equal(string.Empty, InformacaoAdicionalAttribute.ObterInformacaoAdicional(BaseCalculoDIFAL.BaseICMS));
        }

        [Fact]
        public void GerarQRCode_GivesAJpegAndNothingForEmptyText()
        {
            using (MemoryStream imagem = QRCodeHelper.GerarQRCode("00020126580014BR.GOV.BCB.PIX", 180, 0))
            {
                var bytes = imagem.ToArray();
                // FF D8 is the JPEG start-of-image marker.
                Assert.Equal(0xFF, bytes[0]);
                Assert.Equal(0xD8, bytes[1]);
            }
            // Empty input gives null instead of a stream, so callers must check the result before
            // using or disposing it.
            Assert.Null(QRCodeHelper.GerarQRCode(""));
        }

        [Fact]
        public void RemoverCaracteresEspeciais_NodeList_EscapesTheTextOnceAndBlanksThePipe()
        {
            var xml = new System.Xml.XmlDocument();
            xml.LoadXml("<enviNFe><NFe><xProd>Porca &amp; parafuso | M8</xProd></NFe></enviNFe>");

            // The cleanup is called on the root element's node list and still reaches the text of
            // the nested xProd.
            new CaracteresEspeciais().RemoverCaracteresEspeciais(xml.GetElementsByTagName("enviNFe"));

            // The ampersand stays escaped once instead of becoming &amp;amp;. The pipe becomes a
            // blank between its two existing spaces, which leaves three spaces in a row.
            Assert.Equal("Porca &amp; parafuso   M8", xml.GetElementsByTagName("xProd")[0].InnerXml);
        }

        [Fact]
        public void MargePaginasPorFolha_PutsTwoPagesOnEachLandscapeSheet()
        {
            var saida = new MemoryStream();
            var documento = new iTextSharp.text.Document(iTextSharp.text.PageSize.A4);
            iTextSharp.text.pdf.PdfWriter.GetInstance(documento, saida);
            // Builds a three-page A4 document in memory to serve as the merge input.
            documento.Open();
            for (int pagina = 1; pagina <= 3; pagina++)
            {
                if (pagina > 1) documento.NewPage();
                documento.Add(new iTextSharp.text.Paragraph("Pagina " + pagina));
            }
            documento.Close();

            var merge = new PDFMerge();
            merge.Add(saida.ToArray());
            var leitor = new iTextSharp.text.pdf.PdfReader(merge.MargePaginasPorFolha().ToArray());
            // Three pages at two per sheet give two sheets, with the last holding one page, and
            // the first sheet must be wider than it is tall.
            Assert.Equal(2, leitor.NumberOfPages);
            Assert.True(leitor.GetPageSize(1).Width > leitor.GetPageSize(1).Height);
        }
    }
}
