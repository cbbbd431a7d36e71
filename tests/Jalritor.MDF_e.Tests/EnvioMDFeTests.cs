/*
 * Tests the MDF-e classes end to end. EnvioMDFe builds, signs and sends the manifest, ConsultaMDFe
 * reads its situation, and EncerramentoMDFe and CancelamentoMDFe send events. Manifesto gives one
 * road manifest with two NF-e unloaded in a single municipality, and CertificadoTeste signs it.
 * ServicoFiscalLocal answers the service calls, records each request and replies with the envelope
 * its function builds. The send and event tests run inside a web request context that AbrirSite
 * creates in a temporary folder and FecharSite removes.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Security.Cryptography.Xml;
using System.Web;
using System.Web.Hosting;
using System.Xml;
using Jalritor.MDF_e.Entidade;
using Xunit;

namespace Jalritor.MDF_e.Tests
{
    /// <summary>The generators run under the Brazilian culture of the shops (dates are parsed as dd/MM/yyyy).</summary>
    public class EnvioMDFeTests : IDisposable
    {
        private const string Mdfe = "http://www.portalfiscal.inf.br/mdfe";
        /// <summary>
        /// This holds the culture in effect before the test, so Dispose can put it back.
        /// </summary>
        private readonly CultureInfo _cultura = CultureInfo.CurrentCulture;

        public EnvioMDFeTests()
        {
            // xUnit makes a new instance for each test, so every test gets pt-BR here and the old
            // culture back in Dispose.
            CultureInfo.CurrentCulture = new CultureInfo("pt-BR");
        }

        public void Dispose()
        {
            CultureInfo.CurrentCulture = _cultura;
        }

        private static MDFe Manifesto()
        {
            // Some fields are set so the generated values can be checked below: a lower-case
            // plate, tpRod 3, and an issue time with no offset.
            var mdfe = new MDFe
            {
                nrLote = "1",
                Ide_CodUFEmitente = 43,
                Ide_Ambiente = 2,
                Ide_TipoEmitente = 2,
                Ide_Serie = 1,
                Ide_NumeroMDFe = 1234,
                Ide_ModalidadeTransporte = 1,
                Ide_DataHoraEmissao = new DateTime(2024, 3, 5, 10, 0, 0),
                Ide_TipoEmissao = TipoEmissao.NORMAL,
                Ide_ProcessoMDFe = 0,
                Ide_VersaoProcesso = "1.0",
                Ide_UFCarregamento = "RS",
                Ide_UFDescarregamento = "SC",
                Ide_TipoCarga = "05",
                Ide_DescricaoProdutoPredominante = "SOJA EM GRAOS",
                Ide_CEPCidadeCarregamento = "95000000",
                Ide_CEPCidadeDescarregamento = "88000000",
                Emit_CNPJ = "61099008000141",
                Emit_InscricaoEstadual = "0290000000",
                Emit_NomeRazaoSocial = "EMPRESA TESTE LTDA",
                Emit_Logradouro = "RUA UM",
                Emit_Numero = "10",
                Emit_Bairro = "CENTRO",
                Emit_CodMunicipio = 4305108,
                Emit_NomeMunicipio = "CAXIAS DO SUL",
                Emit_CEP = "95000000",
                Emit_SiglaUF = "RS",
                Rodo_RNTRC = "12345678",
                VeiTra_PlacaVeiculo = "abc1d23",
                VeiTra_Tara = 8000,
                VeiTra_CapacidadeKG = 25000,
                VeiTra_TipoRodado = 3,
                VeiTra_TipoCarroceria = 2,
                VeiTra_UFVeiculoLicenciamento = "RS"
            };
            mdfe.ListaMunicipiosCarregamento.Add(new MDFeMunicipiosCarregamento { CodMunicipio = 4305108, NomeMunicipio = "CAXIAS DO SUL" });
            mdfe.ListaCondutor.Add(new MDFeCondutor { Nome = "MOTORISTA TESTE", CPF = "12345678909" });
            var descarga = new MDFeMunicipiosDescarregamento { CodMunicipio = 4205407, NomeMunicipio = "FLORIANOPOLIS" };
            // The two NF-e add up to a load value of 1500.5 + 499.5 = 2000 and a weight of 1200.25
            // + 300 = 1500.25, the totals checked in tot.
            descarga.MDFeNFe.Add(new MDFeNFe { ChaveAcesso = "43240361099008000141550010000012341000012345", ValorTotalCarga = 1500.5m, PesoBrutoCarga = 1200.25m });
            descarga.MDFeNFe.Add(new MDFeNFe { ChaveAcesso = "43240361099008000141550010000012351000012351", ValorTotalCarga = 499.5m, PesoBrutoCarga = 300m });
            mdfe.ListaMunicipiosDescarregamento.Add(descarga);
            return mdfe;
        }

        /// <summary>
        /// The manifest built from the entity: key, the groups of infMDFe with the road modal, the
        /// totals of the NF-e carried, the QR code, a signature that checks against the certificate,
        /// and the schema checks that TransferirMDFe makes before sending.
        /// </summary>
        [Fact]
        public void MDFeAssinadoComOsGruposDoLeiaute()
        {
            var certificado = CertificadoTeste.Certificado();

            // GerarXMLEnvio builds and signs without sending. Any problem is reported in Motivo,
            // which must stay empty.
            var mdfe = new EnvioMDFe().GerarXMLEnvio(Manifesto(), certificado);

            Assert.True(string.IsNullOrEmpty(mdfe.Motivo), mdfe.Motivo);
            Assert.Equal(44, mdfe.Ide_ChaveAcessoMDFe.Length);
            // The 43 digits before the check digit follow the key layout: 43, year and month 2403,
            // the CNPJ, model 58, series 001, number 000001234, emission type 1 and the
            // eight-digit code. The 44th digit is the check digit.
            Assert.StartsWith("4324036109900800014158001000001234105032434", mdfe.Ide_ChaveAcessoMDFe);

            var envelope = new XmlDocument { PreserveWhitespace = true };
            envelope.LoadXml(mdfe.XmlEnvio);
            var ns = new XmlNamespaceManager(envelope.NameTable);
            ns.AddNamespace("m", Mdfe);
            ns.AddNamespace("ds", SignedXml.XmlDsigNamespaceUrl);

            // enviMDFe sits inside mdfeDadosMsg, the message element of the envelope.
            Assert.Equal("mdfeDadosMsg", envelope.SelectSingleNode("//m:enviMDFe", ns).ParentNode.LocalName);
            Assert.Equal("43", envelope.GetElementsByTagName("cUF")[0].InnerText);
            var inf = envelope.SelectSingleNode("//m:MDFe/m:infMDFe", ns);
            Assert.Equal("MDFe" + mdfe.Ide_ChaveAcessoMDFe, inf.Attributes["Id"].Value);
            foreach (var grupo in new[] { "ide", "emit", "infModal/m:rodo/m:veicTracao", "infDoc/m:infMunDescarga", "prodPred", "tot", "infRespTec" })
                Assert.NotNull(inf.SelectSingleNode("m:" + grupo, ns));
            Assert.Equal("58", inf.SelectSingleNode("m:ide/m:mod", ns).InnerText);
            // The issue time is given without an offset and is written with -03:00.
            Assert.Equal("2024-03-05T10:00:00-03:00", inf.SelectSingleNode("m:ide/m:dhEmi", ns).InnerText);
            // The plate is upper-cased, and tpRod is padded to two digits, 03.
            Assert.Equal("ABC1D23", inf.SelectSingleNode("m:infModal/m:rodo/m:veicTracao/m:placa", ns).InnerText);
            Assert.Equal("03", inf.SelectSingleNode("m:infModal/m:rodo/m:veicTracao/m:tpRod", ns).InnerText);
            Assert.Equal("2", inf.SelectSingleNode("m:tot/m:qNFe", ns).InnerText);
            // vCarga has two decimals and qCarga has four: 2000.00 and 1500.2500.
            Assert.Equal("2000.00", inf.SelectSingleNode("m:tot/m:vCarga", ns).InnerText);
            Assert.Equal("1500.2500", inf.SelectSingleNode("m:tot/m:qCarga", ns).InnerText);
            Assert.Contains("chMDFe=" + mdfe.Ide_ChaveAcessoMDFe, envelope.SelectSingleNode("//m:infMDFeSupl/m:qrCodMDFe", ns).InnerText);

            // The signature is checked on the lot as the service reads it, out of the envelope.
            var lote = new XmlDocument { PreserveWhitespace = true };
            // The lot is reloaded alone with whitespace kept, so the digest is computed over the
            // same text that was signed.
            lote.LoadXml(envelope.SelectSingleNode("//m:enviMDFe", ns).OuterXml);
            var assinatura = (XmlElement)lote.SelectSingleNode("//m:MDFe/ds:Signature", ns);
            var signed = new SignedXml(lote);
            signed.LoadXml(assinatura);
            // Passing true checks only the signature, without building a chain, which the
            // self-signed certificate would fail.
            Assert.True(signed.CheckSignature(certificado, true));

            // Invoke wraps any failure of these checks in a TargetInvocationException, which fails
            // the test.
            var validar = typeof(EnvioMDFe).Assembly.GetType("Jalritor.MDF_e.UtilMDFe.ValidarXml");
            validar.GetMethod("ValidarXMLEnvio").Invoke(null, new object[] { envelope });
            validar.GetMethod("ValidarXMLModalRodoviario").Invoke(null, new object[] { envelope });
        }

        /// <summary>An ampersand in a name goes into the manifest once escaped, as typed.</summary>
        [Fact]
        public void MDFeComEComercialNoNome()
        {
            var manifesto = Manifesto();
            manifesto.Emit_NomeRazaoSocial = "SILVA & FILHOS LTDA";

            var mdfe = new EnvioMDFe().GerarXMLEnvio(manifesto, CertificadoTeste.Certificado());

            var envelope = new XmlDocument();
            envelope.LoadXml(mdfe.XmlEnvio);
            // InnerText unescapes once, so reading SILVA & FILHOS LTDA here means the ampersand
            // went in as &amp; and not doubled.
            Assert.Equal("SILVA & FILHOS LTDA", envelope.GetElementsByTagName("xNome")[0].InnerText);
        }

        /// <summary>
        /// The situation of a manifest that holds a driver inclusion event: its authorization and
        /// protocol come back on the manifest.
        /// </summary>
        [Fact]
        public void ConsultaDeMDFeComInclusaoDeCondutor()
        {
            // The reply holds the manifest's protocol and also an included-driver event, which has
            // its own status 135 and protocol 943240000000003.
            using (new ServicoFiscalLocal(p => ServicoFiscalLocal.Envelope("<mdfeConsultaMDFResult xmlns=\"http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeConsulta\"><retConsSitMDFe versao=\"3.00\" xmlns=\"http://www.portalfiscal.inf.br/mdfe\"><tpAmb>2</tpAmb><cStat>100</cStat><xMotivo>Autorizado o uso do MDF-e</xMotivo><cUF>43</cUF>"
                + "<protMDFe versao=\"3.00\"><infProt><dhRecbto>2024-03-05T10:01:00-03:00</dhRecbto><nProt>943240000000001</nProt><cStat>100</cStat></infProt></protMDFe>"
                + "<procEventoMDFe versao=\"3.00\"><eventoMDFe versao=\"3.00\"><infEvento><tpEvento>110114</tpEvento><detEvento versaoEvento=\"3.00\"><evIncCondutorMDFe><descEvento>Inclusao Condutor</descEvento><condutor><xNome>OUTRO MOTORISTA</xNome><CPF>12345678909</CPF></condutor></evIncCondutorMDFe></detEvento></infEvento></eventoMDFe>"
                + "<retEventoMDFe versao=\"3.00\"><infEvento><cStat>135</cStat><nProt>943240000000003</nProt></infEvento></retEventoMDFe></procEventoMDFe></retConsSitMDFe></mdfeConsultaMDFResult>")))
            {
                var mdfe = new ConsultaMDFe().ConsultaSituacaoMDFE(Manifesto(), CertificadoTeste.Certificado());

                // Motivo and Protocolo come from protMDFe, not from the event's return, whose
                // cStat and nProt differ.
                Assert.Equal("100 - Autorizado o uso do MDF-e", mdfe.Motivo);
                Assert.Equal("943240000000001", mdfe.Protocolo);
            }
        }

        /// <summary>
        /// The manifest sent and then closed as the ERP does it, inside a web request of a site
        /// on the root path: both reach the national MDF-e services, the service's protocols come
        /// back on the manifest, and the files are kept in the MDFe folder beside the site.
        /// </summary>
        [Fact]
        public void MDFeEnviadoEEncerrado()
        {
            // The try below makes FecharSite run even when an assertion fails, so later tests do
            // not inherit this request context.
            var raiz = AbrirSite();
            var certificado = CertificadoTeste.Certificado();
            try
            {
                // Requests carrying evEncMDFe get the event reply. Any other request, which here
                // is the send, gets the authorization reply.
                using (var sefaz = new ServicoFiscalLocal(p => ServicoFiscalLocal.Envelope(p.Corpo.Contains("evEncMDFe")
                    ? "<mdfeRecepcaoEventoResult xmlns=\"http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeRecepcaoEvento\"><retEventoMDFe versao=\"3.00\" xmlns=\"http://www.portalfiscal.inf.br/mdfe\"><infEvento><tpAmb>2</tpAmb><cOrgao>43</cOrgao><cStat>135</cStat><xMotivo>Evento registrado e vinculado ao MDF-e</xMotivo><nProt>943240000000002</nProt></infEvento></retEventoMDFe></mdfeRecepcaoEventoResult>"
                    : "<mdfeRecepcaoResult xmlns=\"http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeRecepcaoSinc\"><retMDFe versao=\"3.00\" xmlns=\"http://www.portalfiscal.inf.br/mdfe\"><tpAmb>2</tpAmb><cUF>43</cUF><cStat>104</cStat><xMotivo>Arquivo processado</xMotivo><protMDFe versao=\"3.00\"><infProt><tpAmb>2</tpAmb><chMDFe>x</chMDFe><dhRecbto>2024-03-05T10:01:00-03:00</dhRecbto><nProt>943240000000001</nProt><cStat>100</cStat><xMotivo>Autorizado o uso do MDF-e</xMotivo></infProt></protMDFe></retMDFe></mdfeRecepcaoResult>")))
                {
                    var mdfe = new EnvioMDFe().TransferirMDFe(Manifesto(), certificado);

                    // Motivo shows the 100 from protMDFe, not the 104 of the lot itself.
                    Assert.Equal("100 - Autorizado o uso do MDF-e", mdfe.Motivo);
                    Assert.Equal("943240000000001", mdfe.Protocolo);
                    // The signed file goes under MDFe/Assinadas/202403, the year and month of
                    // issue, in the folder above site. If the file is missing, the failure message
                    // lists every file found.
                    Assert.True(File.Exists(Path.Combine(raiz, "MDFe", "Assinadas", "202403", mdfe.Ide_ChaveAcessoMDFe + "-env.xml")),
                        string.Join(", ", Directory.GetFiles(raiz, "*", SearchOption.AllDirectories)));

                    // The closing takes the manifest returned by the send, which carries its key
                    // and protocol.
                    mdfe = new EncerramentoMDFe().SolicitarEncerramento(mdfe, new DateTime(2024, 3, 6), 42, 4205407, certificado);

                    Assert.Equal("135 - Evento registrado e vinculado ao MDF-e", mdfe.Motivo);
                    Assert.Equal("943240000000002", mdfe.ProtocoloEncerramento);
                    Assert.Equal(2, sefaz.Pedidos.Count);
                    Assert.All(sefaz.Pedidos, p => Assert.Equal("mdfe-homologacao.svrs.rs.gov.br", p.Host));
                    // Pedidos[1] is the closing event, and it carries the municipality 4205407 as
                    // cMun.
                    Assert.Contains("<cMun>4205407</cMun>", sefaz.Pedidos[1].Corpo);
                }
            }
            finally
            {
                FecharSite(raiz);
            }
        }

        /// <summary>The cancellation sends the justification as typed, in UTF-8.</summary>
        [Fact]
        public void CancelamentoEnviaAJustificativaComoDigitada()
        {
            var raiz = AbrirSite();
            try
            {
                using (var sefaz = new ServicoFiscalLocal(p => ServicoFiscalLocal.Envelope("<mdfeRecepcaoEventoResult xmlns=\"http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeRecepcaoEvento\"><retEventoMDFe versao=\"3.00\" xmlns=\"http://www.portalfiscal.inf.br/mdfe\"><infEvento><cStat>135</cStat><xMotivo>Evento registrado e vinculado ao MDF-e</xMotivo><nProt>943240000000004</nProt></infEvento></retEventoMDFe></mdfeRecepcaoEventoResult>")))
                {
                    var mdfe = Manifesto();
                    // The key and protocol are set by hand, because this test cancels without
                    // sending the manifest first.
                    mdfe.Ide_ChaveAcessoMDFe = "43240361099008000141580010000012341050324340";
                    mdfe.Protocolo = "943240000000001";

                    new CancelamentoMDFe().SolicitarCamcelamento(mdfe, "Carga devolvida – cliente & transportadora", CertificadoTeste.Certificado());

                    // The ampersand is escaped once, and the en dash stays a literal character in
                    // the UTF-8 body.
                    Assert.Contains("<xJust>Carga devolvida – cliente &amp; transportadora</xJust>", sefaz.Pedidos.Single().Corpo);
                }
            }
            finally
            {
                FecharSite(raiz);
            }
        }

        /// <summary>
        /// A web request of a site on the root path, in a new folder whose "site" holds the site;
        /// returns that folder.
        /// </summary>
        private static string AbrirSite()
        {
            // A GUID name gives each test its own folder. site is made inside it, so files written
            // beside the site still land under raiz.
            var raiz = Path.Combine(Path.GetTempPath(), "mdfe_" + Guid.NewGuid().ToString("N"));
            var site = Path.Combine(raiz, "site");
            Directory.CreateDirectory(site);
            // .appPath and .appVPath are the AppDomain values the hosting environment reads for
            // the site's physical root and virtual path; here the root is "/".
            AppDomain.CurrentDomain.SetData(".appPath", site + Path.DirectorySeparatorChar);
            AppDomain.CurrentDomain.SetData(".appVPath", "/");
            // SimpleWorkerRequest makes a request for default.aspx with no query, writing its
            // output to a StringWriter that is never read.
            HttpContext.Current = new HttpContext(new SimpleWorkerRequest("default.aspx", "", new StringWriter()));
            return raiz;
        }

        private static void FecharSite(string raiz)
        {
            // Cleared so that no later test runs with this request context.
            HttpContext.Current = null;
            // An IOException, such as from a file still held open, only leaves the temporary
            // folder behind.
            try { Directory.Delete(raiz, true); } catch (IOException) { }
        }
    }
}
