/*
 * Sends request XML to the municipal SOAP service and returns the reply as a string. Each call
 * builds its own HTTPS binding that authenticates with the client certificate given at
 * construction, points the client at a URL from the service configuration, sends the document's
 * InnerXml, and closes the client.
 */
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.NFSe_Services_NotaGoiania_2_0;

namespace Jalritor.NFS_e.NotaGoiania_2_0
{
    internal class Transmissao
    {

        /// <summary>
        /// Client certificate presented during the TLS handshake on each call.
        /// </summary>
        private X509Certificate2 _certificado;
        private SIS_ServicoNFSe _servicoNFSe;
        /// <summary>
        /// Instancia o objeto da classe Transmissao
        /// </summary>
        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// Enviar o RPS para a prefeitura do municipio
        /// </summary>
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc, CAD_NFSe nfse)
        {
            BasicHttpBinding b = new BasicHttpBinding();
            // Transport mode requires an https URL in the service configuration.
            b.Security.Mode = BasicHttpSecurityMode.Transport;
            b.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

            // The address comes from URLRecepcionarLoteRPS, while the operation invoked below is
            // GerarNfse.
            EndpointAddress endPoint = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);

            NFSeSoapClient NFSeSoapClient = new NFSeSoapClient(b, endPoint);
            NFSeSoapClient.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string xmlRetornoResultado = NFSeSoapClient.GerarNfse(xmlDoc.InnerXml);

            // Close is reached only when the call returns normally.
            NFSeSoapClient.Close();
            return xmlRetornoResultado;
        }

        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc, CAD_NFSe nfse)
        {
            BasicHttpBinding b = new BasicHttpBinding();
            b.Security.Mode = BasicHttpSecurityMode.Transport;
            b.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

            // Uses the consultation URL configured for query by RPS.
            EndpointAddress endPoint = new EndpointAddress(_servicoNFSe.URLConsultarNfsePorRPS);

            NFSeSoapClient NFSeSoapClient = new NFSeSoapClient(b, endPoint);
            NFSeSoapClient.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string xmlRetornoResultado = NFSeSoapClient.ConsultarNfseRps(xmlDoc.InnerXml);

            NFSeSoapClient.Close();
            return xmlRetornoResultado;
        }
    }
}
