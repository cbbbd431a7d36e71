/*
 * Tests the SigIss 1.03 provider's query. The invoice's print link, verification code and amounts
 * must be read from the EspelhoNfse document in the SOAP answer. Resposta builds that answer
 * around caller-supplied DadosNfse fields. Consultar runs one query by RPS for invoice 70001 and
 * returns the updated note.
 */
using System.Xml;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;
using Xunit;

namespace Jalritor.NFS_e.Tests
{
    /// <summary>
    /// SigIss 1.03 through the factory: the note that the query gives back (its print link and
    /// amounts) comes back into the invoice.
    /// </summary>
    [Collection("Fabrica")]
    public class FabricaSigIssTests
    {
        /// <summary>
        /// Namespace of EspelhoNfse and everything under it. RetornoNota resets the default
        /// namespace to empty just above, so Nfse and its children take this one.
        /// </summary>
        private const string Esquema = "http://iss.londrina.pr.gov.br/nfse/xmlschema/v1_03r2";

        /// <summary>
        /// The caller's fields are inserted before TomadorCpfCnpj inside DadosNfse. This lets each
        /// test vary the amounts while the identification stays the same.
        /// </summary>
        private static System.Func<string, string> Resposta(string dados)
        {
            return corpo => ServicoMunicipalLocal.Envelope(
                "<ConsultarNfseServicoPrestadoResponse xmlns=\"http://iss.londrina.pr.gov.br/ws/v1_03\"><RetornoNota xmlns=\"\">" +
                "<EspelhoNfse xmlns=\"" + Esquema + "\"><Nfse><IdentificacaoNfse><Numero>70001</Numero><CodigoVerificacao>SIG-CV</CodigoVerificacao>" +
                "<LinkImpressao>https://nfse.exemplo/imprimir?n=70001</LinkImpressao></IdentificacaoNfse>" +
                "<DadosNfse>" + dados + "<TomadorCpfCnpj>11222333000181</TomadorCpfCnpj></DadosNfse></Nfse></EspelhoNfse>" +
                "</RetornoNota></ConsultarNfseServicoPrestadoResponse>");
        }

        private static CAD_NFSe Consultar(string dados)
        {
            var nfse = NotaTeste.Nota();
            nfse.NumeroNFSe = "70001";
            // The local service is disposed as soon as the query returns, so the note is checked
            // after the service has stopped.
            using (new ServicoMunicipalLocal(Provedor.SigIss_1_03, Resposta(dados)))
                new ConsultaNFSe().Consultar(nfse, CertificadoTeste.Certificado(), TipoServicoNFSe.Servico_consultar_nfse_rps);
            return nfse;
        }

        [Fact]
        public void NotaSemObservacoesGuardaOLinkDeImpressao()
        {
            var nfse = Consultar("<ValorServicos>1000.00</ValorServicos>");

            Assert.Equal(TipoSituacaoNFSe.Processado_Com_Sucesso, nfse.Situacao);
            Assert.Equal("SIG-CV", nfse.Codigo_Verificacao);
            Assert.Equal("https://nfse.exemplo/imprimir?n=70001", nfse.LinkNfse);
        }

        /// <summary>
        /// Amounts such as 654321.99 must reach Ret_BaseCalculo, Ret_ValorIss and
        /// Ret_ValorTotalLiquido with their cents. RetornoXML must keep the note's original
        /// dot-decimal text.
        /// </summary>
        [Fact]
        public void ValoresNaCasaDasCentenasDeMilharesMantemOsCentavos()
        {
            var nfse = Consultar("<Aliquota>2.00</Aliquota><ValorServicos>654321.99</ValorServicos><BaseCalculo>654321.99</BaseCalculo>" +
                                 "<ValorIss>13086.44</ValorIss><ValorLiquidoNfse>654321.99</ValorLiquidoNfse>");

            Assert.Equal(654321.99m, nfse.Ret_BaseCalculo);
            Assert.Equal(13086.44m, nfse.Ret_ValorIss);
            Assert.Equal(654321.99m, nfse.Ret_ValorTotalLiquido);
            var nota = new XmlDocument();
            nota.LoadXml(nfse.RetornoXML);
            Assert.Equal("654321.99", nota.GetElementsByTagName("ValorServicos", Esquema)[0].InnerText);
            Assert.Equal("654321.99", nota.GetElementsByTagName("ValorLiquidoNfse", Esquema)[0].InnerText);
        }
    }
}
