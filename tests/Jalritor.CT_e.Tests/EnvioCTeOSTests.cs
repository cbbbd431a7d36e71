/*
 * Builds a CT-e OS of model 67 from the entity and lets EnvioCTeOS_4_00 produce the send envelope,
 * signed with a throwaway certificate. It then unpacks the gzip and Base64 payload in cteDadosMsg
 * and reads the XML back to check the layout groups, the formatted values, the QR code, the
 * signature and the schema. The pt-BR culture set in the constructor and restored in Dispose makes
 * the decimal separator a comma, so the values asserted with a point show that the generator does
 * not format with the current culture.
 */
using System;
using System.Globalization;
using System.IO;
using System.IO.Compression;
using System.Security.Cryptography.Xml;
using System.Text;
using System.Xml;
using Jalritor.CT_e.Entidade;
using Jalritor.CT_e.UtilCTe;
using Xunit;

namespace Jalritor.CT_e.Tests
{
    /// <summary>The generators run under the Brazilian culture of the shops.</summary>
    public class EnvioCTeOSTests : IDisposable
    {
        private const string Cte = "http://www.portalfiscal.inf.br/cte";
        /// <summary>
        /// Captured when the field is set, before the constructor switches to pt-BR, so that
        /// Dispose can restore it.
        /// </summary>
        private readonly CultureInfo _cultura = CultureInfo.CurrentCulture;

        public EnvioCTeOSTests()
        {
            CultureInfo.CurrentCulture = new CultureInfo("pt-BR");
        }

        public void Dispose()
        {
            CultureInfo.CurrentCulture = _cultura;
        }

        /// <summary>
        /// The entity gives the plate in lower case and the quantity as 40, so the test can see the
        /// generator upper-case the plate and give the quantity fixed decimal places.
        /// </summary>
        private static CTe Conhecimento()
        {
            var cte = new CTe
            {
                Ide_CodUFEmitente = 43,
                Ide_Ambiente = 2,
                Ide_ModeloDocumento = "67",
                Ide_Serie = 1,
                Ide_NumeroCTe = 77,
                Ide_CFOP = "5357",
                Ide_NaturezaOperacao = "PRESTACAO DE SERVICO DE TRANSPORTE DE PESSOAS",
                Ide_DataHoraEmissao = new DateTime(2024, 3, 5, 10, 0, 0),
                Ide_VersaoProcesso = "1.0",
                Ide_CodigoMunicipioEnvio = 4305108,
                Ide_NomeMunicipioEnvio = "CAXIAS DO SUL",
                Ide_SiglaUFEnvio = "RS",
                Ide_Modal = 1,
                Ide_TipoServico = 6,
                Ide_TomadorPapel = 1,
                Ide_CodigoMunicipioInicio = 4305108,
                Ide_NomeMunicipioInicio = "CAXIAS DO SUL",
                Ide_SiglaUFInicio = "RS",
                Ide_CodigoMunicipioFim = 4314902,
                Ide_NomeMunicipioFim = "PORTO ALEGRE",
                Ide_SiglaUFFim = "RS",
                Emit_CNPJ = "61099008000141",
                Emit_InscricaoEstadual = "0290000000",
                Emit_NomeRazaoSocial = "EMPRESA TESTE LTDA",
                Emit_CodigoRegimeTributario = "3",
                Emit_Logradouro = "RUA UM",
                Emit_Numero = "10",
                Emit_Bairro = "CENTRO",
                Emit_CodMunicipio = 4305108,
                Emit_NomeMunicipio = "CAXIAS DO SUL",
                Emit_CEP = "95000000",
                Emit_SiglaUF = "RS",
                Toma_CNPJ = "11222333000181",
                Toma_InscricaoEstadual = "0960000000",
                Toma_NomeRazaoSocial = "TOMADOR TESTE SA",
                Toma_Logradouro = "AV DOIS",
                Toma_Numero = "200",
                Toma_Bairro = "CENTRO",
                Toma_CodMunicipio = 4314902,
                Toma_NomeMunicipio = "PORTO ALEGRE",
                Toma_SiglaUF = "RS",
                PresServ_ValorTotal = 1500.5m,
                PresServ_ValorAReceber = 1500.5m,
                Icms_CST = "00",
                Icms_ValorBaseCalculo = 1500.5m,
                Icms_Aliquota = 12m,
                Icms_Valor = 180.06m,
                Rem_SiglaUF = "RS",
                Dest_SiglaUF = "RS",
                OS_InfNorm_DescricaoServico = "FRETAMENTO",
                OS_InfNorm_Quantidade = 40m,
                ModalRodoviarioOS = new CTeOSRodo { TAF = "123456789012", Veic_placa = "abc1d23", Veic_SiglaUFLicenciamento = "RS" }
            };
            // PresServ_ValorPrestacao is a collection on the entity, so the value component is
            // added after the initializer.
            cte.PresServ_ValorPrestacao.Add(new CTeValorPrestacao { Nome = "FRETE", Valor = 1500.5m });
            return cte;
        }

        private static string Descompactar(string base64)
        {
            // Reverses what the generator put in cteDadosMsg: Base64 to bytes, then gunzip, then
            // UTF-8 text.
            using (var entrada = new GZipStream(new MemoryStream(Convert.FromBase64String(base64)), CompressionMode.Decompress))
            using (var leitor = new StreamReader(entrada, Encoding.UTF8))
                return leitor.ReadToEnd();
        }

        /// <summary>
        /// The CT-e OS built from the entity goes gzip and Base64 in cteDadosMsg; unpacked it holds
        /// the layout groups, the ICMS of its CST, the road modal, the QR code and a signature that
        /// checks against the certificate, and it passes the OS schema check.
        /// </summary>
        [Fact]
        public void CTeOSAssinadoComOsGruposDoLeiaute()
        {
            var certificado = CertificadoTeste.Certificado();

            var cte = new EnvioCTeOS_4_00.EnvioCTeOS_4_00().GerarXMLEnvio(Conhecimento(), certificado);

            // Motivo holds the generator's error text, so an empty value means success, and
            // passing it as the message shows the error when the assertion fails.
            Assert.True(string.IsNullOrEmpty(cte.Motivo), cte.Motivo);
            // These 43 leading digits follow from the entity: state 43, emission 2403, the
            // emitter's CNPJ, model 67, series 001 and number 000000077, followed by further
            // digits. The key's last digit is not compared.
            Assert.StartsWith("4324036109900800014167001000000077105032477", cte.Ide_ChaveAcessoCTe);
            var envelope = new XmlDocument();
            envelope.LoadXml(cte.XmlEnvio);
            // GetElementsByTagName matches the qualified name in any namespace, so the next line
            // checks that the namespace is the OS reception one.
            var dados = envelope.GetElementsByTagName("cteDadosMsg")[0];
            Assert.Equal("http://www.portalfiscal.inf.br/cte/wsdl/CTeRecepcaoOSV4", dados.NamespaceURI);

            // Whitespace is kept as read because the signature check recomputes the digest over
            // the same nodes, and any reformatting would make it fail.
            var doc = new XmlDocument { PreserveWhitespace = true };
            doc.LoadXml(Descompactar(dados.InnerText));
            var ns = new XmlNamespaceManager(doc.NameTable);
            ns.AddNamespace("c", Cte);
            ns.AddNamespace("ds", SignedXml.XmlDsigNamespaceUrl);

            var inf = doc.SelectSingleNode("/c:CTeOS[@versao='4.00']/c:infCte", ns);
            Assert.Equal("CTe" + cte.Ide_ChaveAcessoCTe, inf.Attributes["Id"].Value);
            foreach (var grupo in new[] { "ide", "emit", "toma", "vPrest", "imp", "infCTeNorm/c:infServico", "infCTeNorm/c:infModal/c:rodoOS", "infRespTec" })
                Assert.NotNull(inf.SelectSingleNode("c:" + grupo, ns));
            Assert.Equal("67", inf.SelectSingleNode("c:ide/c:mod", ns).InnerText);
            // Ide_Modal 1 is written as the two digits 01.
            Assert.Equal("01", inf.SelectSingleNode("c:ide/c:modal", ns).InnerText);
            Assert.Equal("61099008000141", inf.SelectSingleNode("c:emit/c:CNPJ", ns).InnerText);
            Assert.Equal("11222333000181", inf.SelectSingleNode("c:toma/c:CNPJ", ns).InnerText);
            // The value 1500.5 comes out as 1500.50 with a point, where pt-BR would print 1500,50,
            // and 40 comes out as 40.0000 in the same way.
            Assert.Equal("1500.50", inf.SelectSingleNode("c:vPrest/c:vTPrest", ns).InnerText);
            Assert.Equal("180.06", inf.SelectSingleNode("c:imp/c:ICMS/c:ICMS00/c:vICMS", ns).InnerText);
            Assert.Equal("40.0000", inf.SelectSingleNode("c:infCTeNorm/c:infServico/c:infQ/c:qCarga", ns).InnerText);
            // The entity's abc1d23 comes out as ABC1D23.
            Assert.Equal("ABC1D23", inf.SelectSingleNode("c:infCTeNorm/c:infModal/c:rodoOS/c:veic/c:placa", ns).InnerText);
            Assert.Contains("chCTe=" + cte.Ide_ChaveAcessoCTe, doc.SelectSingleNode("//c:infCTeSupl/c:qrCodCTe", ns).InnerText);

            var signed = new SignedXml(doc);
            signed.LoadXml((XmlElement)doc.SelectSingleNode("/c:CTeOS/ds:Signature", ns));
            // Passing true asks only that the signature verify and skips chain building, which a
            // self-signed certificate would fail.
            Assert.True(signed.CheckSignature(certificado, true));

            // The schema check runs on the unpacked document, and any exception it throws fails
            // the test.
            ValidarXml_4_00.ValidarXMLEnvio_OS(doc);
        }
    }
}
