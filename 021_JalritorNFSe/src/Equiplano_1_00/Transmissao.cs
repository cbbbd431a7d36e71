/*
 * Sends signed NFS-e XML to the Equiplano 1.00 SOAP endpoints configured in SIS_ServicoNFSe and
 * returns each reply as text. One binding is built per instance and shared by the four operations.
 * Each call creates its own client for the matching URL, attaches the certificate, and passes a
 * fixed "1" together with the document's InnerXml. The callers in this program create a new
 * Transmissao for every request.
 */
using System.ServiceModel;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.NFSe_Services_EQUIPLANO_1_00;

namespace Jalritor.NFS_e.Equiplano_1_00
{
    /// <summary>
    /// Responsável por realizar os envios para o Webservice do município.
    /// </summary>
    public class Transmissao : TransmissaoNFSe
    {
        /// <summary>
        /// Uses HTTPS with client-certificate authentication. With Transport mode, the configured
        /// endpoint URLs must use the https scheme.
        /// </summary>
        private readonly BasicHttpBinding _binding;

        /// <summary>
        /// Construtor
        /// </summary>
        public Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado) : base(servicoNFSe, certificado)
        {
            _binding = new BasicHttpBinding();
            _binding.Security.Mode = BasicHttpSecurityMode.Transport;
            _binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
        }

        public string RecepcionarLoteRps(XmlDocument xmlDoc)
        {
            var endPoint = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);
            var proxy = new EnfsPortTypeClient(_binding, endPoint);
            // This is the certificate presented to the server during the TLS handshake.
            proxy.ClientCredentials.ClientCertificate.Certificate = _certificado;

            // A null reply becomes an empty string, so callers never receive null from a completed
            // call.
            return proxy.esRecepcionarLoteRps("1", xmlDoc.InnerXml) ?? string.Empty;
        }

        public string ConsultarLoteRps(XmlDocument xmlDoc)
        {
            var endPoint = new EndpointAddress(_servicoNFSe.URLConsultarLoteRPS);
            var proxy = new EnfsPortTypeClient(_binding, endPoint);
            proxy.ClientCredentials.ClientCertificate.Certificate = _certificado;

            return proxy.esConsultarLoteRps("1", xmlDoc.InnerXml) ?? string.Empty;
        }

        public string ConsultarNfsePorRps(XmlDocument xmlDoc)
        {
            var endPoint = new EndpointAddress(_servicoNFSe.URLConsultarNfse);
            var proxy = new EnfsPortTypeClient(_binding, endPoint);
            proxy.ClientCredentials.ClientCertificate.Certificate = _certificado;

            return proxy.esConsultarNfsePorRps("1", xmlDoc.InnerXml) ?? string.Empty;
        }

        public string CancelarNfse(XmlDocument xmlDoc)
        {
            var endPoint = new EndpointAddress(_servicoNFSe.URLCancelarNfse);
            var proxy = new EnfsPortTypeClient(_binding, endPoint);
            proxy.ClientCredentials.ClientCertificate.Certificate = _certificado;

            return proxy.esCancelarNfse("1", xmlDoc.InnerXml) ?? string.Empty;
        }

    }
}
