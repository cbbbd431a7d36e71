/*
 * Drives sending and cancelling for the GEFISCO_1_0 provider against a local service whose answer
 * is one Nota with a given number and situation, whatever the request says. Each operation makes
 * one call, so the note read back from the request and the fields written to the note come from
 * the same exchange. The Fabrica collection keeps these tests from running in parallel with the
 * other factory tests.
 */
using System.Linq;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using Xunit;

namespace Jalritor.NFS_e.Tests
{
    /// <summary>
    /// GEFISCO (LeRPSeGravaNota: the note recorded and answered in one call) through the factory:
    /// the note built from the invoice, the recorded note read back, and the cancellation sent as
    /// the same note in situation "C".
    /// </summary>
    [Collection("Fabrica")]
    public class FabricaGefiscoTests
    {
        private const string Ns = "http://tempuri.org";

        /// <summary>
        /// numero fills iNota and situacao fills sSituacao. An empty numero gives an answer with a
        /// note that has no number.
        /// </summary>
        private static string Resposta(string corpo, string numero, string situacao)
        {
            return ServicoMunicipalLocal.Envelope("<LeRPSeGravaNotaResponse xmlns=\"" + Ns + "\"><tNota><Nota><sRetorno>Nota gravada</sRetorno>" +
                                                  "<iRecibo>55</iRecibo><iNota>" + numero + "</iNota><sCodigoVerificador>GF-CV</sCodigoVerificador>" +
                                                  "<sSituacao>" + situacao + "</sSituacao><tTomador><sCPFTomador>11222333000181</sCPFTomador></tTomador>" +
                                                  "</Nota></tNota></LeRPSeGravaNotaResponse>");
        }

        /// <summary>
        /// Finds the Nota element in the tempuri namespace of the request, so the note sent can be
        /// checked field by field.
        /// </summary>
        private static XmlElement Nota(string soap)
        {
            var doc = new XmlDocument();
            doc.LoadXml(soap);
            return (XmlElement)doc.GetElementsByTagName("Nota", Ns)[0];
        }

        [Fact]
        public void NotaVaiAoServicoENumeroGravadoVoltaParaANota()
        {
            var nfse = NotaTeste.Nota();
            // The responder passes 7001 and N, so the number read back into the note is 7001.
            using (var servico = new ServicoMunicipalLocal(Provedor.GEFISCO_1_0, corpo => Resposta(corpo, "7001", "N")))
            {
                new EnvioNFSe().Transmitir(nfse, CertificadoTeste.Certificado());

                var nota = Nota(servico.Pedidos.Single());
                Assert.Equal("12345", nota["sContribuinte", Ns].InnerText);
                Assert.Equal("55", nota["iRecibo", Ns].InnerText);
                // A new note is sent with situation N, the same letter the answer returns for it.
                Assert.Equal("N", nota["sSituacao", Ns].InnerText);
                Assert.Equal("J", nota["tTomador", Ns]["sTipoTomador", Ns].InnerText);
                Assert.Equal("1", nota["iLinhas", Ns].InnerText);
                Assert.Equal("Suporte tecnico", nota["tItens", Ns].GetElementsByTagName("sDescricao", Ns)[0].InnerText);

                Assert.Equal(TipoSituacaoNFSe.Processado_Com_Sucesso, nfse.Situacao);
                Assert.Equal("7001", nfse.NumeroNFSe);
                Assert.Equal("GF-CV", nfse.Codigo_Verificacao);
            }
        }

        [Fact]
        public void RespostaSemNumeroDeixaAMensagemDoServicoComoInconformidade()
        {
            var nfse = NotaTeste.Nota();
            using (new ServicoMunicipalLocal(Provedor.GEFISCO_1_0, corpo => Resposta(corpo, "", "N")))
            {
                new EnvioNFSe().Transmitir(nfse, CertificadoTeste.Certificado());

                // With iNota empty, the note is left in Inconformidade and the service's sRetorno
                // text becomes SituacaoInfo.
                Assert.Equal(TipoSituacaoNFSe.Inconformidade, nfse.Situacao);
                Assert.Equal("Nota gravada", nfse.SituacaoInfo);
            }
        }

        [Fact]
        public void CancelamentoEnviaAMesmaNotaNaSituacaoCECancelaANota()
        {
            var nfse = NotaTeste.Nota();
            nfse.NumeroNFSe = "7001";
            using (var servico = new ServicoMunicipalLocal(Provedor.GEFISCO_1_0, corpo => Resposta(corpo, "7001", "C")))
            {
                new CancelarNFSe().Cancelar(nfse, CertificadoTeste.Certificado());

                // Cancelling sends the same Nota structure with iNota set to the note's number,
                // sSituacao set to C and the reason in sObservacao1. The answer's C then marks the
                // note Cancelado.
                var nota = Nota(servico.Pedidos.Single());
                Assert.Equal("7001", nota["iNota", Ns].InnerText);
                Assert.Equal("C", nota["sSituacao", Ns].InnerText);
                Assert.Equal("Erro na emissao", nota["sObservacao1", Ns].InnerText);
                Assert.Equal(TipoSituacaoNFSe.Cancelado, nfse.Situacao);
            }
        }
    }
}
