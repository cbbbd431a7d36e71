/*
 * Sends request documents that are already built to the IssWeb SOAP service and returns each
 * response as an XML string. Each operation builds a BasicHttpBinding and switches to transport
 * security with a client certificate when the configured URL contains "https". It then forces TLS
 * 1.2, opens an IssWebWSClient, turns the XmlDocument into the typed request and calls the service
 * with the configured username and password. Finally it closes the client and re-serializes the
 * response. All four operations, query and cancel included, address
 * SIS_ServicoNFSe.URLRecepcionarLoteRPS.
 */
using Evvavex.Serialization.Xml;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.NFSe_Services_IssWeb_2_01;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.Xml;

namespace Jalritor.NFS_e.IssWeb_2_01
{
    /// <summary>
    /// Holds one service configuration and certificate; each method opens and closes its own
    /// client, so an instance can serve several calls.
    /// </summary>
    internal class Transmissao
    {
        /// <summary>
        /// Attached to the client only for URLs containing "https"; otherwise it is ignored.
        /// </summary>
        X509Certificate2 _certificado;
        SIS_ServicoNFSe _servicoNFSe;

        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding binding = new BasicHttpBinding();

            // This is a substring match, so a URL containing "https" anywhere, not only as its
            // scheme, turns on transport security.
            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
            {
                binding.Security.Mode = BasicHttpSecurityMode.Transport;
                binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            }

            // ServicePointManager.SecurityProtocol is process-wide, so this also limits every
            // other HTTP connection in the process to TLS 1.2.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);
            IssWebWSClient IssWeb = new IssWebWSClient(binding, endpoint);

            // The certificate is set after the client is built and before the call, so the
            // Certificate credential type chosen above can be satisfied.
            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
                IssWeb.ClientCredentials.ClientCertificate.Certificate = _certificado;

            // The caller's XmlDocument is turned back into the typed object that the client
            // expects.
            EnviarLoteRpsSincronoEnvio Envio = XmlHelper.Deserialize<EnviarLoteRpsSincronoEnvio>(xmlDoc);
            EnviarLoteRpsSincronoResposta response = IssWeb.recepcionarLoteRpsSincrono(Envio, _servicoNFSe.Username, _servicoNFSe.Password);
            IssWeb.Close();

            XmlDocument xmlResposta = XmlHelper.Serialize(response, null);
            // Callers parse this string by tag name.
            return xmlResposta.InnerXml;
        }

        /// <summary>
        /// Same sequence as EnviarLoteRpsEnvio but calls consultarLoteRps; used by
        /// Consultar_LoteRPS.
        /// </summary>
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding binding = new BasicHttpBinding();

            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
            {
                binding.Security.Mode = BasicHttpSecurityMode.Transport;
                binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            }

            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);
            IssWebWSClient IssWeb = new IssWebWSClient(binding, endpoint);

            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
                IssWeb.ClientCredentials.ClientCertificate.Certificate = _certificado;

            ConsultarLoteRpsEnvio Envio = XmlHelper.Deserialize<ConsultarLoteRpsEnvio>(xmlDoc);
            ConsultarLoteRpsResposta response = IssWeb.consultarLoteRps(Envio, _servicoNFSe.Username, _servicoNFSe.Password);
            IssWeb.Close();

            XmlDocument xmlResposta = XmlHelper.Serialize(response, null);
            return xmlResposta.InnerXml;
        }

        /// <summary>
        /// Same sequence, calling consultarNfsePorRps; used by Consultar_NFSePorRPS.
        /// </summary>
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding binding = new BasicHttpBinding();

            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
            {
                binding.Security.Mode = BasicHttpSecurityMode.Transport;
                binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            }

            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);
            IssWebWSClient IssWeb = new IssWebWSClient(binding, endpoint);

            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
                IssWeb.ClientCredentials.ClientCertificate.Certificate = _certificado;

            ConsultarNfseRpsEnvio Envio = XmlHelper.Deserialize<ConsultarNfseRpsEnvio>(xmlDoc);
            ConsultarNfseRpsResposta response = IssWeb.consultarNfsePorRps(Envio, _servicoNFSe.Username, _servicoNFSe.Password);
            IssWeb.Close();

            XmlDocument xmlResposta = XmlHelper.Serialize(response, null);
            return xmlResposta.InnerXml;
        }

        /// <summary>
        /// Same sequence, calling cancelarNfse with a CancelarNfseEnvio built from the document.
        /// </summary>
        internal string Cancelar(XmlDocument xmlDoc)
        {
            BasicHttpBinding binding = new BasicHttpBinding();

            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
            {
                binding.Security.Mode = BasicHttpSecurityMode.Transport;
                binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            }

            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);
            IssWebWSClient IssWeb = new IssWebWSClient(binding, endpoint);

            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
                IssWeb.ClientCredentials.ClientCertificate.Certificate = _certificado;

            CancelarNfseEnvio Envio = XmlHelper.Deserialize<CancelarNfseEnvio>(xmlDoc);
            CancelarNfseResposta response = IssWeb.cancelarNfse(Envio, _servicoNFSe.Username, _servicoNFSe.Password);
            IssWeb.Close();

            XmlDocument xmlResposta = XmlHelper.Serialize(response, null);
            return xmlResposta.InnerXml;
        }
    }
}
