/*
 * Sends prepared NFS-e request documents to the municipal SOAP service over HTTPS, authenticating
 * with a client certificate. Each public method creates its own client from a transport-security
 * binding, builds the same XML header string from the note, passes the header and the request body
 * as strings, closes the client and returns the raw XML reply. All four operations use the URL
 * configured as URLRecepcionarLoteRPS.
 */
using System.Xml;
using System.ServiceModel;
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.NFSe_Services_Safeweb_2_0;

namespace Jalritor.NFS_e.Safeweb_2_0
{
    /// <summary>
    /// Holds the certificate and service configuration given at construction; a new instance is
    /// created per request.
    /// </summary>
    internal class Transmissao
    {
        private X509Certificate2 _certificado;
        private Jalritor.NFS_e.Entidade.SIS_ServicoNFSe _servicoNFSe;

        internal Transmissao(Jalritor.NFS_e.Entidade.SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// Builds the header as a string: municipality IBGE code, environment type and the emitter
        /// document. The document goes in a Cnpj tag even when it has 11 characters.
        /// </summary>
        private string Cabecalho(Jalritor.NFS_e.Entidade.CAD_NFSe nfse)
        {
            string retOut = string.Empty;
            retOut = "<CabecalhoEnvio Versao=\"0\" xmlns=\"http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd\">";
            retOut = retOut + "      <CodigoIbge>" + nfse.Emi_Cod_MunicipioIBGE.ToString() + "</CodigoIbge>";
            retOut += "      <VersaoDados>0</VersaoDados>";
            retOut = retOut + "      <TpAmb>" + nfse.tipopAmbiente.ToString() + "</TpAmb>";
            retOut = retOut + "      <Cnpj>" + nfse.Emi_CPF_CNPJ + "</Cnpj>";
            retOut += "</CabecalhoEnvio>";

            return retOut;
        }

        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc, Entidade.CAD_NFSe nfse)
        {
            #region codigo versao 475
            // Transport mode requires an HTTPS endpoint, and the Certificate credential type makes
            // the channel present _certificado during the TLS handshake.
            BasicHttpBinding serviceSecurity = new BasicHttpBinding();
            serviceSecurity.Security.Mode = BasicHttpSecurityMode.Transport;
            serviceSecurity.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            EndpointAddress endPoint = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);
            NfseWebServiceSoapClient redeService = new NfseWebServiceSoapClient(serviceSecurity, endPoint);
            redeService.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string cabecalho = Cabecalho(nfse);

            // Only the body's InnerXml is sent, so any XML declaration on the document is left
            // out.
            var retornoXml = redeService.RecepcionarLoteRps(cabecalho, xmlDoc.InnerXml);

            // Close runs only after a successful call; if the call throws, the exception reaches
            // the caller without it.
            redeService.Close();
            #endregion

            return retornoXml;
        }

        /// <summary>
        /// Same connection steps as EnviarLoteRpsEnvio, calling ConsultarLoteRps.
        /// </summary>
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc, Entidade.CAD_NFSe nfse)
        {
            #region codigo versao 475
            BasicHttpBinding serviceSecurity = new BasicHttpBinding();
            serviceSecurity.Security.Mode = BasicHttpSecurityMode.Transport;
            serviceSecurity.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            EndpointAddress endPoint = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);
            NfseWebServiceSoapClient redeService = new NfseWebServiceSoapClient(serviceSecurity, endPoint);
            redeService.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string cabecalho = Cabecalho(nfse);

            var retornoXml = redeService.ConsultarLoteRps(cabecalho, xmlDoc.InnerXml);

            redeService.Close();
            #endregion

            return retornoXml;
        }

        /// <summary>
        /// Same connection steps, calling ConsultarNfsePorRps; the reply is parsed by
        /// ConsultasNFSe.
        /// </summary>
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc, Entidade.CAD_NFSe nfse)
        {
            #region codigo versao 475
            BasicHttpBinding serviceSecurity = new BasicHttpBinding();
            serviceSecurity.Security.Mode = BasicHttpSecurityMode.Transport;
            serviceSecurity.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            EndpointAddress endPoint = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);
            NfseWebServiceSoapClient redeService = new NfseWebServiceSoapClient(serviceSecurity, endPoint);
            redeService.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string cabecalho = Cabecalho(nfse);

            var retornoXml = redeService.ConsultarNfsePorRps(cabecalho, xmlDoc.InnerXml);

            redeService.Close();
            #endregion

            return retornoXml;
        }

        /// <summary>
        /// Same connection steps, calling CancelarNfse with the prepared cancellation document.
        /// </summary>
        internal string Cancelar(XmlDocument xmlDoc, Entidade.CAD_NFSe nfse)
        {
            #region codigo versao 475
            BasicHttpBinding serviceSecurity = new BasicHttpBinding();
            serviceSecurity.Security.Mode = BasicHttpSecurityMode.Transport;
            serviceSecurity.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            EndpointAddress endPoint = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);
            NfseWebServiceSoapClient redeService = new NfseWebServiceSoapClient(serviceSecurity, endPoint);
            redeService.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string cabecalho = Cabecalho(nfse);

            var retornoXml = redeService.CancelarNfse(cabecalho, xmlDoc.InnerXml);

            redeService.Close();
            #endregion

            return retornoXml;
        }
    }
}
