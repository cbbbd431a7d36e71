/*
 * Sends prepared XML documents to the municipal web service over SOAP and returns the raw reply
 * string. Every method repeats the same steps: a new BasicHttpBinding with transport security and
 * client certificate authentication, and the endpoint URL for that operation taken from
 * SIS_ServicoNFSe. Each then creates an NfseServicesClient carrying the constructor's certificate,
 * makes one call with an empty first argument and the document's InnerXml, and closes the client.
 * A Transmissao holds no connection state between calls, so one instance can serve several calls
 * in any order.
 */
using System.ServiceModel;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Net = System.Net;
using System.ServiceModel.Security;
using Jalritor.NFS_e.NFSe_Services_WebISS_1_0;

namespace Jalritor.NFS_e.WebISS_1_0
{
    internal class Transmissao
    {
        /// <summary>
        /// The certificate used for TLS client authentication on each call; both fields are set
        /// only by the constructor.
        /// </summary>
        X509Certificate2 _certificado;
        Entidade.SIS_ServicoNFSe _servicoNFSe;

        internal Transmissao(Entidade.SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// Lot submission, sent to URLRecepcionarLoteRPS.
        /// </summary>
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            var binding = new BasicHttpBinding();
            // Assigning ServicePointManager.SecurityProtocol affects the whole process and
            // replaces the earlier value. After any call, only TLS 1.2 is enabled for connections
            // managed by ServicePointManager.
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12;
            binding.Security.Mode = BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType =
                HttpClientCredentialType.Certificate;
            var endpoint =
                new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);

            var cliente = new NfseServicesClient(
                    binding,
                    endpoint);
            cliente.ClientCredentials.ClientCertificate.Certificate = _certificado;
            var xmlResposta = cliente.RecepcionarLoteRps("", xmlDoc.InnerXml);
            // Close runs only when the call returns; an exception from the service propagates
            // before it.
            cliente.Close();

            return xmlResposta;
        }

        /// <summary>
        /// Lot situation query, sent to URLConsultarSituacaoLoteRPS.
        /// </summary>
        internal string ConsultarSituacaoLoteRpsEnvio(XmlDocument xmlDoc)
        {
            var binding = new BasicHttpBinding();
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12;
            binding.Security.Mode = BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType =
                HttpClientCredentialType.Certificate;
            var endpoint =
                new EndpointAddress(_servicoNFSe.URLConsultarSituacaoLoteRPS);

            var cliente = new NfseServicesClient(
                    binding,
                    endpoint);
            cliente.ClientCredentials.ClientCertificate.Certificate = _certificado;
            var xmlResposta = cliente.ConsultarSituacaoLoteRps("", xmlDoc.InnerXml);
            cliente.Close();

            return xmlResposta;
        }

        /// <summary>
        /// Invoice-by-RPS query, sent to URLConsultarNfsePorRPS.
        /// </summary>
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            var binding = new BasicHttpBinding();
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12;
            binding.Security.Mode = BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType =
                HttpClientCredentialType.Certificate;
            var endpoint =
                new EndpointAddress(_servicoNFSe.URLConsultarNfsePorRPS);

            var cliente = new NfseServicesClient(
                    binding,
                    endpoint);
            cliente.ClientCredentials.ClientCertificate.Certificate = _certificado;
            var xmlResposta = cliente.ConsultarNfsePorRps("", xmlDoc.InnerXml);
            cliente.Close();

            return xmlResposta;
        }

        /// <summary>
        /// Lot query by protocol, sent to URLConsultarLoteRPS.
        /// </summary>
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {
            var binding = new BasicHttpBinding();
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12;
            binding.Security.Mode = BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType =
                HttpClientCredentialType.Certificate;
            var endpoint =
                new EndpointAddress(_servicoNFSe.URLConsultarLoteRPS);

            var cliente = new NfseServicesClient(
                    binding,
                    endpoint);
            cliente.ClientCredentials.ClientCertificate.Certificate = _certificado;
            var xmlResposta = cliente.ConsultarLoteRps("", xmlDoc.InnerXml);
            cliente.Close();

            return xmlResposta;
        }

        /// <summary>
        /// Cancellation, sent to URLCancelarNfse. The document from CancelarNFSe arrives already
        /// signed and is passed on unchanged.
        /// </summary>
        internal string Cancelar(XmlDocument xmlDoc)
        {
            var binding = new BasicHttpBinding();
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12;
            binding.Security.Mode = BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType =
                HttpClientCredentialType.Certificate;
            var endpoint =
                new EndpointAddress(_servicoNFSe.URLCancelarNfse);

            var cliente = new NfseServicesClient(
                    binding,
                    endpoint);
            cliente.ClientCredentials.ClientCertificate.Certificate = _certificado;
            var xmlResposta = cliente.CancelarNfse("", xmlDoc.InnerXml);
            cliente.Close();

            return xmlResposta;
        }
    }
}
