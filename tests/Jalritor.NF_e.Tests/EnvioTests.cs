/*
 * Tests the NF-e and NFC-e generators. It covers the required XML groups and values, the signature
 * over infNFe, the schema check, the error for an unknown UF, the choice of IPI and COFINS groups,
 * dates under a month-first culture, and the bytes that actually go over HTTP. The constructor
 * switches to pt-BR and Dispose puts back the culture saved in _cultura. Each test parses the
 * generated XML again with whitespace preserved before checking XPath values and the signature.
 */
using System;
using System.Globalization;
using System.Security.Cryptography.Xml;
using System.Xml;
using Jalritor.NF_e;
using Xunit;

namespace Jalritor.NF_e.Tests
{
    /// <summary>
    /// The generators run under the Brazilian culture of the shops (dates are parsed as dd/MM/yyyy).
    /// </summary>
    public class EnvioTests : IDisposable
    {
        /// <summary>
        /// Used both as the target of the XPath prefix n and in GetElementsByTagName lookups.
        /// </summary>
        private const string Nfe = "http://www.portalfiscal.inf.br/nfe";
        /// <summary>
        /// Field initializers run before the constructor body, so this captures the culture from
        /// before the switch to pt-BR.
        /// </summary>
        private readonly CultureInfo _cultura = CultureInfo.CurrentCulture;

        public EnvioTests()
        {
            CultureInfo.CurrentCulture = new CultureInfo("pt-BR");
        }

        public void Dispose()
        {
            CultureInfo.CurrentCulture = _cultura;
        }

        /// <summary>
        /// Whitespace is preserved because the signature digest covers the exact text. If
        /// whitespace nodes were dropped on loading, a valid signature could fail to check.
        /// </summary>
        private static XmlDocument Documento(string xml)
        {
            var doc = new XmlDocument { PreserveWhitespace = true };
            doc.LoadXml(xml);
            return doc;
        }

        /// <summary>
        /// XPath 1.0 cannot match elements in a default namespace without a prefix, so the NF-e and
        /// XML-DSig namespaces get the prefixes n and ds.
        /// </summary>
        private static XmlNamespaceManager Nomes(XmlDocument doc)
        {
            var ns = new XmlNamespaceManager(doc.NameTable);
            ns.AddNamespace("n", Nfe);
            ns.AddNamespace("ds", SignedXml.XmlDsigNamespaceUrl);
            return ns;
        }

        /// <summary>The infNFe signature checks against the certificate that made it.</summary>
        private static bool AssinaturaConfere(XmlDocument doc, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado)
        {
            // Takes the first Signature element in the document. Passing true to CheckSignature
            // verifies only against the certificate's key and skips chain validation, so a test
            // certificate is enough.
            var assinatura = (XmlElement)doc.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0];
            var signed = new SignedXml(doc);
            signed.LoadXml(assinatura);
            return signed.CheckSignature(certificado, true);
        }

        /// <summary>
        /// The fixture item is expected to come out with quantity 2.0000 and product value 21.00.
        /// Because there is a single item, the product value also equals the note total vNF.
        /// </summary>
        private static void ConfereGruposObrigatorios(XmlDocument doc, XmlNamespaceManager ns)
        {
            foreach (var grupo in new[] { "ide", "emit", "det", "total", "transp", "pag", "infRespTec" })
                Assert.NotNull(doc.SelectSingleNode("//n:NFe/n:infNFe/n:" + grupo, ns));
            Assert.Equal("4.00", doc.SelectSingleNode("//n:NFe/n:infNFe/@versao", ns).Value);
            Assert.Equal("1", doc.SelectSingleNode("//n:det/@nItem", ns).Value);
            Assert.Equal("2.0000", doc.SelectSingleNode("//n:det/n:prod/n:qCom", ns).InnerText);
            Assert.Equal("21.00", doc.SelectSingleNode("//n:det/n:prod/n:vProd", ns).InnerText);
            Assert.Equal("102", doc.SelectSingleNode("//n:det/n:imposto/n:ICMS/n:ICMSSN102/n:CSOSN", ns).InnerText);
            Assert.Equal("21.00", doc.SelectSingleNode("//n:total/n:ICMSTot/n:vNF", ns).InnerText);
            Assert.Equal("01", doc.SelectSingleNode("//n:pag/n:detPag/n:tPag", ns).InnerText);
            // The signature must be a child of NFe, beside infNFe rather than inside it.
            Assert.NotNull(doc.SelectSingleNode("//n:NFe/ds:Signature", ns));
        }

        [Fact]
        public void NFeAssinadaComOsGruposDoLeiaute()
        {
            var certificado = NotaTeste.Certificado();
            var nota = NotaTeste.Nota("55");

            nota = new EnvioNFe().GerarXMLEnvio(nota, certificado);

            // An empty Motivo means generation succeeded. Passing Motivo as the assertion message
            // shows the error text when the test fails.
            Assert.True(string.IsNullOrEmpty(nota.Motivo), nota.Motivo);
            // XmlEnvio holds the SOAP envelope; the lot goes inside nfeDadosMsg.
            var envelope = Documento(nota.XmlEnvio);
            var lote = envelope.GetElementsByTagName("enviNFe", Nfe);
            Assert.Equal(1, lote.Count);
            Assert.Equal("nfeDadosMsg", lote[0].ParentNode.LocalName);
            // The envelope passes the schema check that TransmitirNFe makes before sending.
            Jalritor.NF_e.UtilNFe.ValidarXml.ValidarXMLEnvio_4_00(envelope);
            // The lot is loaded into a document of its own. This makes the absolute path
            // /n:enviNFe valid, and shows the signature still checks once it is taken out of the
            // envelope.
            var doc = Documento(lote[0].OuterXml);
            var ns = Nomes(doc);
            Assert.NotNull(doc.SelectSingleNode("/n:enviNFe[@versao='4.00']/n:idLote", ns));
            ConfereGruposObrigatorios(doc, ns);
            Assert.Equal("55", doc.SelectSingleNode("//n:ide/n:mod", ns).InnerText);
            Assert.Equal(44, nota.Ide_ChaveAcessoNFe.Length);
            // The infNFe Id is the 44-character access key with NFe in front.
            Assert.Equal("NFe" + nota.Ide_ChaveAcessoNFe, doc.SelectSingleNode("//n:infNFe/@Id", ns).Value);
            Assert.Equal("12345678909", doc.SelectSingleNode("//n:dest/n:CPF", ns).InnerText);
            Assert.True(AssinaturaConfere(doc, certificado));
        }

        [Fact]
        public void NFCeAssinadaComQRCode()
        {
            var certificado = NotaTeste.Certificado();
            var nota = NotaTeste.Nota("65");

            // The NFC-e generator returns the signed XmlDocument itself, not a note carrying a
            // SOAP envelope.
            var doc = new EnvioNFCe().GerarNFCe_4_00(nota, certificado);

            // Re-parsing the serialized text makes the checks run on what would actually be
            // written out, not on the in-memory DOM.
            doc = Documento(doc.OuterXml);
            var ns = Nomes(doc);
            ConfereGruposObrigatorios(doc, ns);
            Assert.Equal("65", doc.SelectSingleNode("//n:ide/n:mod", ns).InnerText);
            Assert.Equal("4", doc.SelectSingleNode("//n:ide/n:tpImp", ns).InnerText);
            var qrCode = doc.SelectSingleNode("//n:NFe/n:infNFeSupl/n:qrCode", ns).InnerText;
            // The QR code text must contain the same access key the generator stored on the note.
            Assert.Contains(nota.Ide_ChaveAcessoNFe, qrCode);
            Assert.False(string.IsNullOrEmpty(doc.SelectSingleNode("//n:NFe/n:infNFeSupl/n:urlChave", ns).InnerText));
            Assert.True(AssinaturaConfere(doc, certificado));
        }

        [Fact]
        public void CodigoDeUFInvalidoNaoGeraNota()
        {
            var nota = NotaTeste.Nota("55");
            nota.Ide_CodUFEmitente = 99;

            // With an unknown UF, generation stops with the fixed message below, and no envelope
            // is produced.
            nota = new EnvioNFe().GerarXMLEnvio(nota, NotaTeste.Certificado());

            Assert.Equal("Erro: UF do emitente inválido!", nota.Motivo);
            Assert.True(string.IsNullOrEmpty(nota.XmlEnvio));
        }

        [Fact]
        public void ItemComIpiSuspensoECofinsPorQuantidade()
        {
            var certificado = NotaTeste.Certificado();
            // Both models get the same tax settings so the IPI and COFINS groups are checked in
            // each generator's output.
            foreach (var modelo in new[] { "55", "65" })
            {
                var nota = NotaTeste.Nota(modelo);
                var item = nota.ListaItens[0];
                item.Prod_IpiCST = 5;
                item.Prod_PisCst = 3;
                item.Prod_PisQ_QuantBCProd = 2m;
                // The PIS and COFINS figures are consistent with each other: 2 × 0.1 = 0.2 for PIS
                // and 2 × 0.5 = 1 for COFINS.
                item.Prod_PisQ_ValorAliquota = 0.1m;
                item.Prod_Pis_Valor = 0.2m;
                item.Prod_CofinsCst = 3;
                item.Prod_CofinsQ_QuantBCProd = 2m;
                item.Prod_CofinsQ_ValorAliProd = 0.5m;
                item.Prod_Cofins_Valor = 1m;

                XmlDocument doc;
                if (modelo == "55")
                {
                    nota = new EnvioNFe().GerarXMLEnvio(nota, certificado);
                    Assert.True(string.IsNullOrEmpty(nota.Motivo), nota.Motivo);
                    // For model 55 the whole envelope is loaded. The // searches still reach the
                    // lot inside nfeDadosMsg.
                    doc = Documento(nota.XmlEnvio);
                }
                else
                    doc = Documento(new EnvioNFCe().GerarNFCe_4_00(nota, certificado).OuterXml);

                var ns = Nomes(doc);
                // The ?. turns a missing group into a failed equality that shows null, instead of
                // a NullReferenceException. CST 5 must come out zero-padded as 05 under IPINT.
                Assert.Equal("05", doc.SelectSingleNode("//n:imposto/n:IPI/n:IPINT/n:CST", ns)?.InnerText);
                Assert.Equal("03", doc.SelectSingleNode("//n:imposto/n:COFINS/n:COFINSQtde/n:CST", ns)?.InnerText);
                Assert.Equal("2.00", doc.SelectSingleNode("//n:imposto/n:COFINS/n:COFINSQtde/n:qBCProd", ns).InnerText);
                Assert.Equal("0.50", doc.SelectSingleNode("//n:imposto/n:COFINS/n:COFINSQtde/n:vAliqProd", ns).InnerText);
            }
        }

        /// <summary>The exit date is 15/03, which a month-first culture cannot read back as dd/MM.</summary>
        [Fact]
        public void NFeGeradaEmCulturaComMesPrimeiro()
        {
            // The culture is changed again inside the test. Dispose still restores the one saved
            // before the constructor ran.
            CultureInfo.CurrentCulture = new CultureInfo("en-US");
            var nota = NotaTeste.Nota("55");

            nota = new EnvioNFe().GerarXMLEnvio(nota, NotaTeste.Certificado());

            Assert.True(string.IsNullOrEmpty(nota.Motivo), nota.Motivo);
            var doc = Documento(nota.XmlEnvio);
            // StartsWith ignores whatever follows the seconds, such as a time-zone offset.
            Assert.StartsWith("2026-03-15T10:00:00", doc.SelectSingleNode("//n:ide/n:dhSaiEnt", Nomes(doc)).InnerText);
        }

        /// <summary>
        /// The signed lot goes to a local HTTP service through Transmissao, as each job sends it,
        /// and arrives with the dash of its item (a character the lot's cleaning keeps) and a
        /// signature that still checks.
        /// </summary>
        [Fact]
        public void EnvioLevaOTextoEmUtf8()
        {
            var certificado = NotaTeste.Certificado();
            var nota = NotaTeste.Nota("55");
            // An en dash, which lies outside ASCII, tests whether the text survives encoding on
            // the wire.
            nota.ListaItens[0].Prod_Descricao = "ARROZ TIPO 1 – 5KG";
            nota = new EnvioNFe().GerarXMLEnvio(nota, certificado);

            // Binding to port 0 makes the system pick a free port. The listener is then stopped so
            // the HttpListener can take that port.
            var livre = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
            livre.Start();
            var url = "http://127.0.0.1:" + ((System.Net.IPEndPoint)livre.LocalEndpoint).Port + "/";
            livre.Stop();
            var escuta = new System.Net.HttpListener();
            escuta.Prefixes.Add(url);
            escuta.Start();
            byte[] recebido = null;
            var servico = System.Threading.Tasks.Task.Run(() =>
            {
                var contexto = escuta.GetContext();
                using (var corpo = new System.IO.MemoryStream())
                {
                    contexto.Request.InputStream.CopyTo(corpo);
                    recebido = corpo.ToArray();
                }
                var resposta = System.Text.Encoding.UTF8.GetBytes("<retorno/>");
                contexto.Response.OutputStream.Write(resposta, 0, resposta.Length);
                contexto.Response.Close();
            });

            new Jalritor.NF_e.UtilNFe.Transmissao().TransmitirNFE(Documento(nota.XmlEnvio), certificado, url, null);
            // Waiting makes sure recebido is assigned before it is read, and rethrows any failure
            // of the listening task.
            servico.Wait();
            escuta.Close();

            // The received bytes are decoded as UTF-8. The en dash reads back correctly and the
            // signature digest matches only if the lot was sent in that encoding.
            var envelope = Documento(System.Text.Encoding.UTF8.GetString(recebido));
            var doc = Documento(envelope.GetElementsByTagName("enviNFe", Nfe)[0].OuterXml);
            Assert.Equal("ARROZ TIPO 1 – 5KG", doc.SelectSingleNode("//n:det/n:prod/n:xProd", Nomes(doc)).InnerText);
            Assert.True(AssinaturaConfere(doc, certificado));
        }
    }
}
