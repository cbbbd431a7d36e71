/*
 * Drives sending and cancelling for the Conam_2_0 provider against a local service that picks its
 * answer by the operation element it finds in the request, then checks the requests received and
 * the fields written back to the note. Sending makes three calls: the RPS batch, the protocol
 * status query and the query for the protocol's notes. Cancelling makes one call. The Fabrica
 * collection keeps these tests from running in parallel with the other factory tests.
 */
using System.Linq;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using Xunit;

namespace Jalritor.NFS_e.Tests
{
    /// <summary>
    /// The Conam family (its own ws_nfe service, no ABRASF) through the factory: the RPS batch with
    /// the user and taxpayer tokens, the protocol, its status and the notes of the protocol read
    /// back, and the cancellation request.
    /// </summary>
    [Collection("Fabrica")]
    public class FabricaConamTests
    {
        /// <summary>
        /// Chooses the answer by the operation tag in the request. Any body without one of the
        /// three send-side tags gets the cancellation answer, and every reply is wrapped as
        /// ws_nfe.&lt;operation&gt;Response in the NFe namespace.
        /// </summary>
        private static string Resposta(string corpo)
        {
            string operacao;
            string conteudo;
            if (corpo.Contains("<PROCESSARPS>"))
            {
                operacao = "PROCESSARPS";
                conteudo = "<Sdt_processarpsout><Retorno>true</Retorno><Protocolo>CNM-1</Protocolo></Sdt_processarpsout>";
            }
            else if (corpo.Contains("<CONSULTAPROTOCOLO>"))
            {
                operacao = "CONSULTAPROTOCOLO";
                conteudo = "<Sdt_consultaprotocoloout><Retorno>true</Retorno><PrtXSts>5</PrtXSts></Sdt_consultaprotocoloout>";
            }
            else if (corpo.Contains("<CONSULTANOTASPROTOCOLO>"))
            {
                operacao = "CONSULTANOTASPROTOCOLO";
                // The notes answer lists one Reg20Item, whose NumNf and CodVernf become the note's
                // number and verification code.
                conteudo = "<Sdt_consultanotasprotocoloout><Retorno>true</Retorno><XML_Notas><Reg20><Reg20Item><NumNf>501</NumNf>" +
                           "<CodVernf>CV501</CodVernf><CpfCnpjTom>11.222.333/0001-81</CpfCnpjTom></Reg20Item></Reg20></XML_Notas></Sdt_consultanotasprotocoloout>";
            }
            else
            {
                operacao = "CANCELANOTAELETRONICA";
                conteudo = "<Sdt_retornocancelanfe><Retorno>true</Retorno></Sdt_retornocancelanfe>";
            }
            return ServicoMunicipalLocal.Envelope("<ws_nfe." + operacao + "Response xmlns=\"NFe\">" + conteudo + "</ws_nfe." + operacao + "Response>");
        }

        private static CAD_NFSe Nota()
        {
            var nfse = NotaTeste.Nota();
            nfse.TokenNFSeUsuario = "USR-TOKEN";
            nfse.TokenNFSeEmpresa = "EMP-TOKEN";
            return nfse;
        }

        /// <summary>
        /// Returns the first child of the first element named metodo, which is the structure that
        /// operation carries. If no element has that name, the indexer returns null and the call
        /// throws.
        /// </summary>
        private static XmlElement Pedido(string soap, string metodo)
        {
            var doc = new XmlDocument();
            doc.LoadXml(soap);
            return (XmlElement)doc.GetElementsByTagName(metodo)[0].FirstChild;
        }

        [Fact]
        public void LoteComOsTokensVaiAoServicoENotaDoProtocoloVoltaParaANota()
        {
            var nfse = Nota();
            using (var servico = new ServicoMunicipalLocal(Provedor.Conam_2_0, Resposta))
            {
                new EnvioNFSe().Transmitir(nfse, CertificadoTeste.Certificado());

                // The three requests are the batch, the protocol query carrying CNM-1 from the
                // batch answer, and the notes query.
                Assert.Equal(3, servico.Pedidos.Count);
                var lote = Pedido(servico.Pedidos[0], "PROCESSARPS");
                Assert.Equal("Sdt_processarpsin", lote.LocalName);
                // The user token goes to CodigoUsuario and the company token goes to
                // CodigoContribuinte, both under Login.
                Assert.Equal("USR-TOKEN", lote["Login", "NFe"]["CodigoUsuario", "NFe"].InnerText);
                Assert.Equal("EMP-TOKEN", lote["Login", "NFe"]["CodigoContribuinte", "NFe"].InnerText);
                var sdt = lote["SDTRPS", "NFe"];
                Assert.Equal("61099008000141", sdt["CPFCNPJ", "NFe"].InnerText);
                Assert.Equal("2.00", sdt["Versao", "NFe"].InnerText);
                Assert.Equal("01.07", sdt.GetElementsByTagName("CodSrv", "NFe")[0].InnerText);
                Assert.Equal("CNM-1", Pedido(servico.Pedidos[1], "CONSULTAPROTOCOLO")["Protocolo", "NFe"].InnerText);

                Assert.Equal("CNM-1", nfse.NumeroProtocolo);
                Assert.Equal(TipoSituacaoNFSe.Processado_Com_Sucesso, nfse.Situacao);
                Assert.Equal("501", nfse.NumeroNFSe);
                Assert.Equal("CV501", nfse.Codigo_Verificacao);
            }
        }

        [Fact]
        public void CancelamentoLevaORpsEOMotivoEConfirmacaoCancelaANota()
        {
            var nfse = Nota();
            nfse.NumeroNFSe = "501";
            using (var servico = new ServicoMunicipalLocal(Provedor.Conam_2_0, Resposta))
            {
                new CancelarNFSe().Cancelar(nfse, CertificadoTeste.Certificado());

                // Single fails unless cancelling made exactly one call. The RPS number, value and
                // reason come from NotaTeste.Nota, and ValorNota is written with two decimals and
                // a dot.
                var pedido = Pedido(servico.Pedidos.Single(), "CANCELANOTAELETRONICA");
                var nota = pedido["Nota", "NFe"];
                Assert.Equal("55", nota["NumeroRps", "NFe"].InnerText);
                Assert.Equal("1000.00", nota["ValorNota", "NFe"].InnerText);
                Assert.Equal("Erro na emissao", nota["MotivoCancelamento", "NFe"].InnerText);
                Assert.Equal(TipoSituacaoNFSe.Cancelado, nfse.Situacao);
            }
        }
    }
}
