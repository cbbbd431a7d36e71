/*
 * Tests the IPM provider through the shared send, cancel and query entry points, against a local
 * service that answers with a fixed function and records each request body in Pedidos. For IPM 1.0
 * the note travels as an nfse document inside a multipart form, next to the login and the city
 * code. Arquivo cuts that document out of the recorded form so its fields and signature can be
 * checked. The send and cancel tests share the Sucesso answer. The last test switches to IPM 2.04
 * to check a query made for a provider identified by CPF.
 */
using System.Linq;
using System.Security.Cryptography.Xml;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using Xunit;

namespace Jalritor.NFS_e.Tests
{
    /// <summary>
    /// IPM 1.0 (the nfse document uploaded as a file in a form with the login and the city's TOM
    /// code) through the factory: the note signed by its id when the city asks for it, the
    /// authenticity code and invoice number read back, a refusal's codes kept, and the
    /// cancellation uploaded as the note in situation C.
    /// </summary>
    [Collection("Fabrica")]
    public class FabricaIpmTests
    {
        /// <summary>
        /// Success answer shared by the send and cancel tests. It carries invoice number 321 and
        /// the code IPM-77. The send test reads IPM-77 back as Codigo_Verificacao, and the cancel
        /// test reads the same value as ProtocoloCancelamento.
        /// </summary>
        private const string Sucesso = "<?xml version='1.0' encoding='iso-8859-1'?><retorno><mensagem><codigo>00001 - Sucesso</codigo></mensagem>" +
                                       "<numero_nfse>321</numero_nfse><cod_verificador_autenticidade>IPM-77</cod_verificador_autenticidade>" +
                                       "<data_nfse>10/12/2026</data_nfse></retorno>";

        /// <summary>
        /// Starts from the shared test note and adds the credentials and TOM codes IPM needs. The
        /// username comes back as the form's "login" value, and the TOM code 7691 as its "cidade"
        /// value.
        /// </summary>
        private static CAD_NFSe Nota()
        {
            var nfse = NotaTeste.Nota();
            nfse.UsernameNFSePrefeitura = "usuario";
            nfse.PasswordNFSePrefeitura = "senha";
            nfse.Emi_CodigoTOM = "7691";
            nfse.Cli_CodigoTOM = "7691";
            return nfse;
        }

        /// <summary>The file part of the form: the nfse document as uploaded.</summary>
        private static XmlDocument Arquivo(string formulario)
        {
            // The slice runs from the first "<nfse" to the end of the first "</nfse>", so only the
            // uploaded document is parsed and the surrounding multipart headers are dropped. If
            // "<nfse" is absent, IndexOf gives -1 and Substring throws.
            int inicio = formulario.IndexOf("<nfse");
            int fim = formulario.IndexOf("</nfse>") + "</nfse>".Length;
            // Whitespace is kept so the parsed document matches the signed bytes; reformatting it
            // could change the digest that CheckSignature recomputes.
            var doc = new XmlDocument { PreserveWhitespace = true };
            doc.LoadXml(formulario.Substring(inicio, fim - inicio));
            return doc;
        }

        /// <summary>
        /// The last constructor argument is a configuration fragment that turns signing on. Without
        /// it, as in the refusal and cancel tests, the assertions below would find no Signature
        /// element.
        /// </summary>
        [Fact]
        public void NotaAssinadaVaiNoFormularioECodigoDeAutenticidadeVoltaParaANota()
        {
            var certificado = CertificadoTeste.Certificado();
            var nfse = Nota();
            nfse.Valor_Total_Servicos = 1234.5m;
            using (var servico = new ServicoMunicipalLocal(Provedor.IPM_1_0, corpo => Sucesso, "text/xml", "<AssinarXML>true</AssinarXML>"))
            {
                new EnvioNFSe().Transmitir(nfse, certificado);

                var formulario = servico.Pedidos.Single();
                // In multipart/form-data a part's header ends with a blank line, so the "\r\n\r\n"
                // places the value directly after the part name.
                Assert.Contains("name=\"login\";\r\n\r\nusuario", formulario);
                Assert.Contains("name=\"cidade\";\r\n\r\n7691", formulario);
                var nota = Arquivo(formulario);
                // The root carries the id "nota", which is the id the signature is made against.
                Assert.Equal("nota", nota.DocumentElement.GetAttribute("id"));
                // 1234.5m is written with a comma as the decimal separator and no padded cents,
                // giving "1234,5".
                Assert.Equal("1234,5", nota.DocumentElement["nf"]["valor_total"].InnerText);
                Assert.Equal("61099008000141", nota.DocumentElement["prestador"]["cpfcnpj"].InnerText);
                Assert.Equal("J", nota.DocumentElement["tomador"]["tipo"].InnerText);
                var assinatura = new SignedXml(nota);
                assinatura.LoadXml((XmlElement)nota.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
                // Passing true checks only the signature value against the certificate's key and
                // skips validating the certificate chain.
                Assert.True(assinatura.CheckSignature(certificado, true));

                Assert.Equal(TipoSituacaoNFSe.Processado_Com_Sucesso, nfse.Situacao);
                Assert.Equal("321", nfse.NumeroNFSe);
                Assert.Equal("IPM-77", nfse.Codigo_Verificacao);
            }
        }

        /// <summary>
        /// The two codigo elements of a refusal are kept whole, numeric prefix included, and joined
        /// with Environment.NewLine into SituacaoInfo; the note ends as Processado_Com_Erro.
        /// </summary>
        [Fact]
        public void RecusaGuardaOsCodigosDoServico()
        {
            var nfse = Nota();
            const string recusa = "<?xml version='1.0' encoding='iso-8859-1'?><retorno><mensagem><codigo>00152 - Tomador invalido</codigo>" +
                                  "<codigo>00160 - Aliquota invalida</codigo></mensagem></retorno>";
            using (new ServicoMunicipalLocal(Provedor.IPM_1_0, corpo => recusa, "text/xml"))
            {
                new EnvioNFSe().Transmitir(nfse, CertificadoTeste.Certificado());

                Assert.Equal(TipoSituacaoNFSe.Processado_Com_Erro, nfse.Situacao);
                Assert.Equal("00152 - Tomador invalido" + System.Environment.NewLine + "00160 - Aliquota invalida", nfse.SituacaoInfo);
            }
        }

        /// <summary>
        /// IPM has no separate cancellation document. The note is uploaded again with its invoice
        /// number, situacao "C" and the reason in observacao. The Sucesso answer then marks it
        /// Cancelado.
        /// </summary>
        [Fact]
        public void CancelamentoVaiComoANotaNaSituacaoCECancelaANota()
        {
            var nfse = Nota();
            nfse.NumeroNFSe = "321";
            using (var servico = new ServicoMunicipalLocal(Provedor.IPM_1_0, corpo => Sucesso, "text/xml"))
            {
                new CancelarNFSe().Cancelar(nfse, CertificadoTeste.Certificado());

                var nota = Arquivo(servico.Pedidos.Single());
                Assert.Equal("321", nota.DocumentElement["nf"]["numero"].InnerText);
                Assert.Equal("C", nota.DocumentElement["nf"]["situacao"].InnerText);
                Assert.Equal("Erro na emissao", nota.DocumentElement["nf"]["observacao"].InnerText);

                Assert.Equal(TipoSituacaoNFSe.Cancelado, nfse.Situacao);
                Assert.Equal("IPM-77", nfse.ProtocoloCancelamento);
            }
        }

        /// <summary>
        /// Uses IPM 2.04 rather than 1.0. Because the provider document has 11 digits, the request
        /// carries it in a Cpf element. Only the error's Codigo, E160, goes to SituacaoInfo; its
        /// Mensagem text is not kept.
        /// </summary>
        [Fact]
        public void ConsultaIpm204DePrestadorPessoaFisicaGuardaOsErrosDoServico()
        {
            var nfse = Nota();
            nfse.Emi_CPF_CNPJ = "12345678909";
            nfse.NumeroNFSe = "321";
            const string recusa = "<ConsultarNfseFaixaResposta><ListaMensagemRetorno><MensagemRetorno><Codigo>E160</Codigo>" +
                                  "<Mensagem>Nota nao encontrada</Mensagem></MensagemRetorno></ListaMensagemRetorno></ConsultarNfseFaixaResposta>";
            using (var servico = new ServicoMunicipalLocal(Provedor.IPM_2_4, corpo => recusa, "text/xml"))
            {
                new ConsultaNFSe().Consultar(nfse, CertificadoTeste.Certificado(), UtilNfse.TipoServicoNFSe.Servico_consultar_situacao_lote_rps);

                Assert.Contains("<Cpf>12345678909</Cpf>", servico.Pedidos.Single());
                Assert.Equal(TipoSituacaoNFSe.Processado_Com_Erro, nfse.Situacao);
                Assert.Equal("E160", nfse.SituacaoInfo);
            }
        }
    }
}
