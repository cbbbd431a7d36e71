/*
 * Turns a signed request document into the typed message for one IssWeb operation, calls that
 * operation, and returns the typed reply serialized back to an XML string. All four methods repeat
 * the same steps: they build the binding, force TLS 1.2, open a client on the configured address,
 * deserialize the input, call the service, close the client and serialize the response. Their only
 * shared state is the configuration and certificate given to the constructor, so the methods can
 * be called in any order.
 */
using Evvavex.Serialization.Xml;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.NFSe_Services_IssWeb_2_02;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.Xml;

namespace Jalritor.NFS_e.IssWeb_2_02
{
    /// <summary>
    /// Sends the signed batch to the IssWeb 2.02 service, as the 2.01 version does: a new WCF client per
    /// call, with the service's username and password passed to the operation and the client
    /// certificate used when the URL is https. Like 2.01, every operation goes to the one service
    /// address set as URLRecepcionarLoteRPS.
    /// </summary>
    internal class Transmissao
    {
        /// <summary>
        /// Client certificate presented during the TLS handshake; it is attached only when the
        /// service address contains "https".
        /// </summary>
        X509Certificate2 _certificado;
        /// <summary>
        /// Service configuration that supplies the endpoint address and the username and password
        /// passed to every operation.
        /// </summary>
        SIS_ServicoNFSe _servicoNFSe;

        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// Despite the name, this deserializes the input as EnviarLoteRpsSincronoEnvio and calls
        /// the synchronous operation. The input document must therefore have that message's shape,
        /// and the returned string is the synchronous reply.
        /// </summary>
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding binding = new BasicHttpBinding();
            // This one check decides both transport security and whether a certificate is
            // attached. For an http address the binding stays unsecured and the certificate is
            // never used.
            var https = _servicoNFSe.URLRecepcionarLoteRPS.Contains("https");
            if (https)
            {
                binding.Security.Mode = BasicHttpSecurityMode.Transport;
                // Transport mode with a Certificate credential type means TLS on the connection,
                // with the certificate assigned below as the client credential.
                binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            }

            // ServicePointManager.SecurityProtocol is process-wide, so this assignment also limits
            // every other HTTP connection in the process to TLS 1.2.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);
            // A fresh client is created on each call, so no channel state carries over between
            // operations.
            IssWebWSClient IssWeb = new IssWebWSClient(binding, endpoint);
            if (https)
                IssWeb.ClientCredentials.ClientCertificate.Certificate = _certificado;

            EnviarLoteRpsSincronoEnvio Envio = XmlHelper.Deserialize<EnviarLoteRpsSincronoEnvio>(xmlDoc);
            // The service checks the credentials passed as operation arguments, not the WCF
            // ClientCredentials.
            EnviarLoteRpsSincronoResposta response = IssWeb.recepcionarLoteRpsSincrono(Envio, _servicoNFSe.Username, _servicoNFSe.Password);
            // The response is already a materialized object, so closing the client here does not
            // affect the serialization below.
            IssWeb.Close();

            // The reply object is turned back into XML, and only InnerXml is returned to the
            // caller.
            XmlDocument xmlResposta = XmlHelper.Serialize(response, null);
            return xmlResposta.InnerXml;
        }

        /// <summary>
        /// Same sequence as the batch send, but it carries a CancelarNfseEnvio to the cancelarNfse
        /// operation.
        /// </summary>
        internal string Cancelar(XmlDocument xmlDoc)
        {
            BasicHttpBinding binding = new BasicHttpBinding();
            var https = _servicoNFSe.URLRecepcionarLoteRPS.Contains("https");
            if (https)
            {
                binding.Security.Mode = BasicHttpSecurityMode.Transport;
                binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            }

            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);
            IssWebWSClient IssWeb = new IssWebWSClient(binding, endpoint);
            if (https)
                IssWeb.ClientCredentials.ClientCertificate.Certificate = _certificado;

            CancelarNfseEnvio Envio = XmlHelper.Deserialize<CancelarNfseEnvio>(xmlDoc);
            CancelarNfseResposta response = IssWeb.cancelarNfse(Envio, _servicoNFSe.Username, _servicoNFSe.Password);
            IssWeb.Close();

            XmlDocument xmlResposta = XmlHelper.Serialize(response, null);
            return xmlResposta.InnerXml;
        }

        /// <summary>
        /// Same sequence for a lot status query by protocol, using the consultarLoteRps operation.
        /// </summary>
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding binding = new BasicHttpBinding();
            var https = _servicoNFSe.URLRecepcionarLoteRPS.Contains("https");
            if (https)
            {
                binding.Security.Mode = BasicHttpSecurityMode.Transport;
                binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            }

            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);
            IssWebWSClient IssWeb = new IssWebWSClient(binding, endpoint);
            if (https)
                IssWeb.ClientCredentials.ClientCertificate.Certificate = _certificado;

            ConsultarLoteRpsEnvio Envio = XmlHelper.Deserialize<ConsultarLoteRpsEnvio>(xmlDoc);
            ConsultarLoteRpsResposta response = IssWeb.consultarLoteRps(Envio, _servicoNFSe.Username, _servicoNFSe.Password);
            IssWeb.Close();

            XmlDocument xmlResposta = XmlHelper.Serialize(response, null);
            return xmlResposta.InnerXml;
        }

        /// <summary>
        /// Same sequence for looking up an NFS-e by its RPS identification, using the
        /// consultarNfsePorRps operation.
        /// </summary>
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding binding = new BasicHttpBinding();
            var https = _servicoNFSe.URLRecepcionarLoteRPS.Contains("https");
            if (https)
            {
                binding.Security.Mode = BasicHttpSecurityMode.Transport;
                binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            }

            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);
            IssWebWSClient IssWeb = new IssWebWSClient(binding, endpoint);
            if (https)
                IssWeb.ClientCredentials.ClientCertificate.Certificate = _certificado;

            ConsultarNfseRpsEnvio Envio = XmlHelper.Deserialize<ConsultarNfseRpsEnvio>(xmlDoc);
            ConsultarNfseRpsResposta response = IssWeb.consultarNfsePorRps(Envio, _servicoNFSe.Username, _servicoNFSe.Password);
            IssWeb.Close();

            XmlDocument xmlResposta = XmlHelper.Serialize(response, null);
            return xmlResposta.InnerXml;
        }
    }
}
