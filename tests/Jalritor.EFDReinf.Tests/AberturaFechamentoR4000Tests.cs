/*
 * Builds the EFD-Reinf R-4099 closing event from a Reinf entity through AberturaFechamentoR4000's
 * non-public GerarReinf. It then signs the evtFech element with AssinarXML and the throwaway
 * certificate. Finally it reads the signed document back with XPath and checks both the layout
 * values and the signature.
 */
using System;
using System.Reflection;
using System.Security.Cryptography.Xml;
using System.Xml;
using Jalritor.EFDReinf.Entidade;
using Jalritor.EFDReinf.UtilReinf;
using Xunit;

namespace Jalritor.EFDReinf.Tests
{
    public class AberturaFechamentoR4000Tests
    {
        /// <summary>
        /// XPath can't reach the layout's default namespace without a prefix, so this namespace is
        /// bound to "r" below.
        /// </summary>
        private const string Leiaute = "http://www.reinf.esocial.gov.br/schemas/evt4099FechamentoDirf/v2_01_02";

        /// <summary>
        /// The R-4099 closing built from the send's entities, as EnviarEvento builds it before the
        /// lot: the layout groups with the taxpayer, the person responsible and fechRet from the
        /// indicator, signed over its id with the test certificate.
        /// </summary>
        [Fact]
        public void R4099AssinadoComOsGruposDoLeiaute()
        {
            var certificado = CertificadoTeste.Certificado();
            var reinf = new Reinf
            {
                Evento_tipoAmbiente = 2,
                Evento_processoEmissao = 1,
                Evento_versaoProcesso = "1.0",
                Evento_periodoApuracao = "2024-03",
                Contribuinte_tipoInscricao = 1,
                Contribuinte_nrInscricao = "61099008",
                evtAberturaFechamento4000 = new AberturaFechamento4000
                {
                    ID = "ID1610990080000002024030510000000001",
                    Responsavel_Nome = "RESPONSAVEL TESTE",
                    Responsavel_CPF = "12345678909",
                    Responsavel_Telefone = "54 99999 0000",
                    Responsavel_Email = "fiscal@empresa.example",
                    Indicativo = IndicativoAberturaFechamento.Abertura
                }
            };

            // GerarReinf is non-public, so it is reached by reflection with the entity as its one
            // argument, and it returns the unsigned document.
            var xml = (XmlDocument)typeof(AberturaFechamentoR4000).GetMethod("GerarReinf", BindingFlags.NonPublic | BindingFlags.Instance)
                                                               .Invoke(new AberturaFechamentoR4000(), new object[] { reinf });
            // The name given is the element to sign, which is the one whose id the signature
            // refers to.
            var assinado = AssinarXML.AssinarXml(xml, "evtFech", certificado);

            // Generating the event also sets the entity's IdLote to the event's ID.
            Assert.Equal(reinf.evtAberturaFechamento4000.ID, reinf.IdLote);
            var ns = new XmlNamespaceManager(assinado.NameTable);
            ns.AddNamespace("r", Leiaute);
            ns.AddNamespace("ds", SignedXml.XmlDsigNamespaceUrl);
            var evt = assinado.SelectSingleNode("/r:Reinf/r:evtFech", ns);
            Assert.Equal(reinf.evtAberturaFechamento4000.ID, evt.Attributes["id"].Value);
            Assert.Equal("2024-03", evt.SelectSingleNode("r:ideEvento/r:perApur", ns).InnerText);
            Assert.Equal("2", evt.SelectSingleNode("r:ideEvento/r:tpAmb", ns).InnerText);
            Assert.Equal("61099008", evt.SelectSingleNode("r:ideContri/r:nrInsc", ns).InnerText);
            // The spaces in the given phone number are dropped in the XML.
            Assert.Equal("54999990000", evt.SelectSingleNode("r:ideRespInf/r:telefone", ns).InnerText);
            // The Abertura indicator comes out as fechRet 1.
            Assert.Equal("1", evt.SelectSingleNode("r:infoFech/r:fechRet", ns).InnerText);

            var signed = new SignedXml(assinado);
            // The signature sits as a child of the Reinf root, beside evtFech.
            signed.LoadXml((XmlElement)assinado.SelectSingleNode("/r:Reinf/ds:Signature", ns));
            // The signature is RSA with SHA-256.
            Assert.Equal(SignedXml.XmlDsigRSASHA256Url, signed.SignedInfo.SignatureMethod);
            // The true argument checks only the signature and not the certificate's chain, which a
            // self-signed certificate would not pass.
            Assert.True(signed.CheckSignature(certificado, true));
        }
    }
}
