/*
 * Runs the national NFS-e API through the factory with JSON bodies, where each XML document
 * travels gzip-compressed and Base64-encoded inside a JSON field. Resposta answers a DPS send with
 * an NFS-e and any other call with an event, both packed by Comprimir. Documento unpacks a named
 * field from a recorded request the reverse way. The tests check the signed DPS, the signed
 * cancellation and its URL, and the fields written back into the invoice.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Security.Cryptography.Xml;
using System.Text;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using Xunit;

namespace Jalritor.NFS_e.Tests
{
    /// <summary>
    /// The national NFS-e through the factory: the signed DPS the API gets (gzip and Base64 in
    /// JSON), the NFS-e it answers read back into the invoice, and the signed cancellation event.
    /// </summary>
    [Collection("Fabrica")]
    public class FabricaAmbienteNacionalTests
    {
        private const string Nacional = "http://www.sped.fazenda.gov.br/nfse";
        /// <summary>
        /// One access key ties together the NFS-e answer, the cancellation URL and the event Ids.
        /// </summary>
        private const string Chave = "41185012261099008000141000000000000125120000000001";

        private static string Resposta(string corpo)
        {
            // A body carrying dpsXmlGZipB64 is a send; any other body is taken as the cancellation
            // event.
            if (corpo.Contains("dpsXmlGZipB64"))
            {
                var nfse = "<NFSe xmlns=\"" + Nacional + "\" versao=\"1.00\"><infNFSe Id=\"NFS" + Chave + "\"><xLocEmi>Maringa</xLocEmi>" +
                           "<nNFSe>125</nNFSe><cStat>100</cStat></infNFSe></NFSe>";
                return "{\"tipoAmbiente\":2,\"versaoAplicativo\":\"SefinNac\",\"dataHoraProcessamento\":\"2026-12-10T09:31:00\"," +
                       "\"chaveAcesso\":\"" + Chave + "\",\"nfseXmlGZipB64\":\"" + Comprimir(nfse) + "\"}";
            }
            var evento = "<evento xmlns=\"" + Nacional + "\" versao=\"1.00\"><infEvento Id=\"EVT1\"><nSeqEvento>1</nSeqEvento>" +
                         "<pedRegEvento versao=\"1.00\"><infPedReg Id=\"PRE" + Chave + "101101001\"><nPedRegEvento>001</nPedRegEvento>" +
                         "<e101101><cMotivo>1</cMotivo><xMotivo>Erro na emissao</xMotivo></e101101></infPedReg></pedRegEvento></infEvento></evento>";
            return "{\"tipoAmbiente\":2,\"versaoAplicativo\":\"SefinNac\",\"dataHoraProcessamento\":\"2026-12-11T10:00:00\",\"eventoXmlGZipB64\":\"" + Comprimir(evento) + "\"}";
        }

        private static string Comprimir(string xml)
        {
            var bytes = Encoding.UTF8.GetBytes(xml);
            using (var saida = new MemoryStream())
            {
                // Disposing the gzip stream before ToArray flushes its last block and footer;
                // reading earlier would give a truncated stream.
                using (var gzip = new GZipStream(saida, CompressionMode.Compress))
                    gzip.Write(bytes, 0, bytes.Length);
                return Convert.ToBase64String(saida.ToArray());
            }
        }

        /// <summary>
        /// A string scan, not a JSON parser: it finds the quoted field name, steps past the next
        /// colon and opening quote, and cuts at the next quote. This works because Base64 holds no
        /// quotes or escapes.
        /// </summary>
        private static XmlDocument Documento(string json, string campo)
        {
            var inicio = json.IndexOf("\"" + campo + "\"", StringComparison.Ordinal);
            var valor = json.Substring(json.IndexOf(':', inicio) + 1).Trim().TrimStart('"');
            valor = valor.Substring(0, valor.IndexOf('"'));
            using (var entrada = new GZipStream(new MemoryStream(Convert.FromBase64String(valor)), CompressionMode.Decompress))
            using (var leitor = new StreamReader(entrada, Encoding.UTF8))
            {
                var doc = new XmlDocument { PreserveWhitespace = true };
                doc.LoadXml(leitor.ReadToEnd());
                return doc;
            }
        }

        [Fact]
        public void DpsAssinadaVaiAoAmbienteNacionalEANfseVoltaParaANota()
        {
            var certificado = CertificadoTeste.Certificado();
            var nfse = NotaTeste.Nota();
            using (var servico = new ServicoMunicipalLocal(Provedor.AmbienteNacional, Resposta, "application/json"))
            {
                new EnvioNFSe().Transmitir(nfse, certificado);

                var dps = Documento(servico.Pedidos.Single(), "dpsXmlGZipB64");
                var ns = new XmlNamespaceManager(dps.NameTable);
                ns.AddNamespace("n", Nacional);
                var inf = (XmlElement)dps.SelectSingleNode("/n:DPS/n:infDPS", ns);
                // The DPS Id is DPS followed by 4118501, 2, the provider's CNPJ, 00000 and RPS
                // number 55 padded to 15 digits.
                Assert.Equal("DPS" + "4118501" + "2" + "61099008000141" + "00000" + "000000000000055", inf.GetAttribute("Id"));
                Assert.Equal("2", inf["tpAmb", Nacional].InnerText);
                Assert.Equal("61099008000141", inf.SelectSingleNode("n:prest/n:CNPJ", ns).InnerText);
                Assert.Equal("11222333000181", inf.SelectSingleNode("n:toma/n:CNPJ", ns).InnerText);
                // The service item sent elsewhere as 01.07 appears here as 010701.
                Assert.Equal("010701", inf.SelectSingleNode("n:serv/n:cServ/n:cTribNac", ns).InnerText);
                // Values carry two decimals here, 1000.00, unlike the ABRASF 1 batch's 1000.
                Assert.Equal("1000.00", inf.SelectSingleNode("n:valores/n:vServPrest/n:vServ", ns).InnerText);
                var assinatura = new SignedXml(dps);
                assinatura.LoadXml((XmlElement)dps.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
                Assert.True(assinatura.CheckSignature(certificado, true));

                Assert.Equal(TipoSituacaoNFSe.Processado_Com_Sucesso, nfse.Situacao);
                Assert.Equal(Chave, nfse.ChaveAcessoNFSe);
                Assert.Equal("125", nfse.NumeroNFSe);
            }
        }

        [Fact]
        public void EventoDeCancelamentoAssinadoVaiAoAmbienteNacionalECancelaANota()
        {
            var certificado = CertificadoTeste.Certificado();
            var nfse = NotaTeste.Nota();
            nfse.ChaveAcessoNFSe = Chave;
            using (var servico = new ServicoMunicipalLocal(Provedor.AmbienteNacional, Resposta, "application/json"))
            {
                new CancelarNFSe().Cancelar(nfse, certificado);

                // The cancellation posts to a path ending in /nfse/, then the invoice's
                // ChaveAcessoNFSe, then /eventos.
                Assert.EndsWith("/nfse/" + Chave + "/eventos", servico.Acoes.Single());
                var pedido = Documento(servico.Pedidos.Single(), "pedidoRegistroEventoXmlGZipB64");
                var inf = (XmlElement)pedido.GetElementsByTagName("infPedReg", Nacional)[0];
                // The event request Id is PRE, then the key, then 101101001. The same 101101 names
                // the e101101 element that holds cMotivo 1.
                Assert.Equal("PRE" + Chave + "101101001", inf.GetAttribute("Id"));
                Assert.Equal(Chave, inf["chNFSe", Nacional].InnerText);
                Assert.Equal("1", inf["e101101", Nacional]["cMotivo", Nacional].InnerText);
                var assinatura = new SignedXml(pedido);
                assinatura.LoadXml((XmlElement)pedido.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
                Assert.True(assinatura.CheckSignature(certificado, true));

                Assert.Equal(TipoSituacaoNFSe.Cancelado, nfse.Situacao);
            }
        }
    }
}
