/*
 * Sends NFSe request documents to the city SOAP web service and returns each reply as an unparsed
 * string. Each of the five methods repeats the same steps with a different endpoint URL and
 * operation name: it builds a transport-secured binding, points a new client at a URL from the
 * service configuration, attaches the client certificate and passes the operation name and the
 * document's markup to RecepcionarXml. The only shared state is the certificate and configuration
 * given to the constructor. A new client is created and closed on every call, so one instance can
 * be reused for several requests in sequence.
 */
using System.ServiceModel;
using Jalritor.NFS_e.NFSe_Services_IssCuritiba_1_0;
using System.Xml;
using System.Security.Cryptography.X509Certificates;
using System.Net;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.IssCuritiba_1_0
{
    class Transmissao
    {
        /// <summary>
        /// Presented as the TLS client certificate on every request, which is how the service
        /// identifies the sender.
        /// </summary>
        private X509Certificate2 _certificado;
        /// <summary>
        /// Supplies the endpoint URL for each operation. Every method reads a different URL
        /// property from it.
        /// </summary>
        private SIS_ServicoNFSe _servicoNFSe;

        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// Sends a batch of RPS for processing. This file shows no parsing of the reply.
        /// </summary>
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            // SecurityProtocol is a static ServicePointManager setting, so this assignment applies
            // to later HTTPS connections anywhere in the process, not only to this client.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            // Transport mode means HTTPS. The certificate on the next line is sent during the TLS
            // handshake, and the message body is not signed by the binding.
            basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            basicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

            var endpointAddress = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);
            var wsCuritiba = new WSNFSeV1001SoapClient(basicHttpBinding, endpointAddress);
            wsCuritiba.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string oRetornoMetodo;
            // The operation name must match the action the URL serves. InnerXml sends the document
            // exactly as the caller left it, including any namespace attributes it removed.
            oRetornoMetodo = wsCuritiba.RecepcionarXml("RecepcionarLoteRps", xmlDoc.InnerXml);
            wsCuritiba.Close();

            return oRetornoMetodo;
        }

        #region Métodos para obter o retorno da prefeitura e converter para o Model Padrão da Prefeitura

        /// <summary>
        /// Método utilizado para consultar a situação de um lote de RPS.
        /// </summary>
        /// <param name="xmlDoc">XML produzido para o envio ao Webservice da Prefeitura.</param>
        /// <returns>Retorno produzido pelo Webservice da prefeitura.</returns>
        internal string ConsultarSituacaoLoteRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            basicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

            var endpointAddress = new EndpointAddress(_servicoNFSe.URLConsultarSituacaoLoteRPS);
            var wsCuritiba = new WSNFSeV1001SoapClient(basicHttpBinding, endpointAddress);
            wsCuritiba.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string oRetornoMetodo;
            oRetornoMetodo = wsCuritiba.RecepcionarXml("ConsultarSituacaoLoteRps", xmlDoc.InnerXml);
            wsCuritiba.Close();

            return oRetornoMetodo;
        }

        /// <summary>
        /// Método utilizado para consultar a situação de uma NFSe através do número de RPS enviado na emissão.
        /// </summary>
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            basicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

            var endpointAddress = new EndpointAddress(_servicoNFSe.URLConsultarNfsePorRPS);
            var wsCuritiba = new WSNFSeV1001SoapClient(basicHttpBinding, endpointAddress);
            wsCuritiba.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string oRetornoMetodo;
            oRetornoMetodo = wsCuritiba.RecepcionarXml("ConsultarNfsePorRps", xmlDoc.InnerXml);
            wsCuritiba.Close();

            return oRetornoMetodo;
        }

        /// <summary>
        /// Método utilizado para consultar a situação do Lote de RPS.
        /// </summary>
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            basicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

            var endpointAddress = new EndpointAddress(_servicoNFSe.URLConsultarLoteRPS);
            var wsCuritiba = new WSNFSeV1001SoapClient(basicHttpBinding, endpointAddress);
            wsCuritiba.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string oRetornoMetodo;
            // ConsultasNFSe checks whether this reply contains "InfNfse" to pick the NFSe handler
            // or the lot status handler.
            oRetornoMetodo = wsCuritiba.RecepcionarXml("ConsultarLoteRps", xmlDoc.InnerXml);
            wsCuritiba.Close();

            return oRetornoMetodo;
        }

        /// <summary>
        /// Método utilizado para cancelar uma NFSe através de seu Número.
        /// </summary>
        internal string Cancelar(XmlDocument xmlDoc)
        {
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            basicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

            var endpointAddress = new EndpointAddress(_servicoNFSe.URLCancelarNfse);
            var wsCuritiba = new WSNFSeV1001SoapClient(basicHttpBinding, endpointAddress);
            wsCuritiba.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string oRetornoMetodo;
            // The reply is returned raw, like every other method in this class, and the caller
            // interprets any error codes in it.
            oRetornoMetodo = wsCuritiba.RecepcionarXml("CancelarNfse", xmlDoc.InnerXml);
            wsCuritiba.Close();

            return oRetornoMetodo;
        }

        #endregion

    }
}
