/*
 * Checks how the reader of distributed documents turns one page from the CT-e distribution service
 * into list items. The test builds a cteProc, then gzips and Base64-encodes it into a docZip as
 * the service sends it. It wraps that in a result document, hands it to ProcessarRetorno and reads
 * the single item off the query. The constructor points the ASP.NET application root at a new
 * temporary folder and sets a current HttpContext, and Dispose clears both.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Text;
using System.Web;
using System.Web.Hosting;
using System.Xml;
using Jalritor.CT_e.Entidade;
using Xunit;

namespace Jalritor.CT_e.Tests
{
    /// <summary>Sets the application's folder, as the other tests of the collection do: they run one at a time.</summary>
    [Collection("Saida")]
    public class DocumentosDestinadosTests : IDisposable
    {
        /// <summary>
        /// A new GUID for each instance keeps each test's folder apart, since xUnit makes one
        /// instance per test.
        /// </summary>
        private readonly string _raiz = Path.Combine(Path.GetTempPath(), "cte_destinados_" + Guid.NewGuid().ToString("N"));

        public DocumentosDestinadosTests()
        {
            var site = Path.Combine(_raiz, "site");
            Directory.CreateDirectory(site);
            AppDomain.CurrentDomain.SetData(".appPath", site + Path.DirectorySeparatorChar);
            AppDomain.CurrentDomain.SetData(".appVPath", "/");
            HttpContext.Current = new HttpContext(new SimpleWorkerRequest("default.aspx", "", new StringWriter()));
        }

        public void Dispose()
        {
            HttpContext.Current = null;
            // If files are still held open the delete throws, and the folder is left behind rather
            // than failing the test.
            try { Directory.Delete(_raiz, true); } catch (IOException) { }
        }

        private static string Compactado(string xml)
        {
            using (var saida = new MemoryStream())
            {
                // The GZip stream is closed before ToArray so that its final block reaches the
                // memory stream, and reading earlier would give truncated data. ToArray still
                // works after that dispose closes the MemoryStream.
                using (var gzip = new GZipStream(saida, CompressionMode.Compress))
                {
                    var bytes = Encoding.UTF8.GetBytes(xml);
                    gzip.Write(bytes, 0, bytes.Length);
                }
                return Convert.ToBase64String(saida.ToArray());
            }
        }

        /// <summary>
        /// A page of the distribution service with one CT-e whose taker is the sender, the company
        /// queried (its CNPJ kept without the leading zero), and which has no recipient: the CT-e
        /// is listed, with an empty recipient name.
        /// </summary>
        [Fact]
        public void CTeDoTomadorEhListadoComCNPJSemZeroESemDestinatario()
        {
            var cte = "<cteProc versao=\"3.00\" xmlns=\"http://www.portalfiscal.inf.br/cte\"><CTe><infCte Id=\"CTe43240361099008000141570010000015011050324015\" versao=\"3.00\">" +
                "<ide><nCT>1501</nCT><dhEmi>2024-03-05T10:00:00-03:00</dhEmi><toma3><toma>0</toma></toma3></ide>" +
                "<emit><CNPJ>61099008000141</CNPJ><xNome>TRANSPORTADORA TESTE LTDA</xNome><enderEmit><UF>RS</UF></enderEmit></emit>" +
                "<rem><CNPJ>01234567000199</CNPJ><xNome>REMETENTE TESTE SA</xNome></rem>" +
                "<vPrest><vTPrest>850.00</vTPrest></vPrest></infCte></CTe></cteProc>";
            var retorno = new XmlDocument();
            retorno.LoadXml("<cteDistDFeInteresseResult xmlns=\"http://www.portalfiscal.inf.br/cte/wsdl/CTeDistribuicaoDFe\"><retDistDFeInt versao=\"1.00\" xmlns=\"http://www.portalfiscal.inf.br/cte\">" +
                "<tpAmb>2</tpAmb><cStat>138</cStat><xMotivo>Documento localizado</xMotivo><ultNSU>000000000000001</ultNSU><maxNSU>000000000000001</maxNSU>" +
                "<loteDistDFeInt><docZip NSU=\"000000000000001\" schema=\"procCTe_v3.00.xsd\">" + Compactado(cte) + "</docZip></loteDistDFeInt></retDistDFeInt></cteDistDFeInteresseResult>");
            // The queried CNPJ 1234567000199 is the sender's 01234567000199 without its leading
            // zero, and toma 0 in the CT-e makes the sender the taker, so the item is expected to
            // be found through that match.
            var consulta = new DownloadDocFiscais { Ambiente = 2, CodUF = 43, CNPJ = "1234567000199" };

            new DownloadDFe().ProcessarRetorno(consulta, retorno, null);

            var item = Assert.Single(consulta.ListaItens);
            Assert.Equal("43240361099008000141570010000015011050324015", item.ChaveCTeId);
            Assert.Equal(1501, item.NumeroCTe);
            Assert.Equal("REMETENTE TESTE SA", item.Rem_NomeRazaoSocial);
            Assert.Equal("", item.Dest_NomeRazaoSocial);
            Assert.Equal(850m, item.ValorPrestacao);
        }
    }
}
