/*
 * Sends request documents to the municipal SOAP service and returns its raw reply strings. The
 * service is built from ServicePointManager and a generated port client. Each of the four methods
 * builds a new BasicHttpBinding with transport security and client-certificate credentials. It
 * then forces TLS 1.2, points a new client at the URL configured for that operation, sends the
 * document's InnerXml and closes the client. The constructor stores the certificate and
 * configuration that every call uses.
 */
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.DBSeller_2_04
{
    /// <summary>
    /// Created fresh for each request by ConsultasNFSe, so no client or binding outlives a single
    /// call.
    /// </summary>
    class Transmissao
    {
        private X509Certificate2 _certificado;
        private SIS_ServicoNFSe _servicoNFSe;

        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// Sends a batch to URLRecepcionarLoteRPS.
        /// </summary>
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            var binding = new System.ServiceModel.BasicHttpBinding();
            binding.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Certificate;

            // This setting is process-wide: it replaces the allowed protocols with TLS 1.2 alone
            // for every later connection in the process, not only this client.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

            var endpointAdress = new System.ServiceModel.EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);
            var client = new NFSe_Services_DBSeller_2_04.DBSellerPortClient(binding, endpointAdress);
            // The certificate is presented during the HTTPS handshake, as the Certificate
            // credential type set on the binding requires.
            client.ClientCredentials.ClientCertificate.Certificate = _certificado;

            // The document goes as a string; callers have already removed the XML declaration, so
            // InnerXml carries none.
            string response = client.RecepcionarLoteRps(xmlDoc.InnerXml);
            client.Close();
            return response;
        }

        /// <summary>
        /// Used by Consultar_LoteRPS and so also by the status query; the target is
        /// URLConsultarLoteRPS.
        /// </summary>
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {
            var binding = new System.ServiceModel.BasicHttpBinding();
            binding.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Certificate;

            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

            var endpointAdress = new System.ServiceModel.EndpointAddress(_servicoNFSe.URLConsultarLoteRPS);
            var client = new NFSe_Services_DBSeller_2_04.DBSellerPortClient(binding, endpointAdress);
            client.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string response = client.ConsultarLoteRps(xmlDoc.InnerXml);
            client.Close();
            return response;
        }

        /// <summary>
        /// Used by Consultar_NFSePorRPS; the target is URLConsultarNfse.
        /// </summary>
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            var binding = new System.ServiceModel.BasicHttpBinding();
            binding.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Certificate;

            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

            var endpointAdress = new System.ServiceModel.EndpointAddress(_servicoNFSe.URLConsultarNfse);
            var client = new NFSe_Services_DBSeller_2_04.DBSellerPortClient(binding, endpointAdress);
            client.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string response = client.ConsultarNfsePorRps(xmlDoc.InnerXml);
            client.Close();
            return response;
        }

        /// <summary>
        /// Sends a cancellation document to URLCancelarNfse and returns the reply unparsed.
        /// </summary>
        internal string Cancelar(XmlDocument xmlDoc)
        {
            var binding = new System.ServiceModel.BasicHttpBinding();
            binding.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Certificate;

            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

            var endpointAdress = new System.ServiceModel.EndpointAddress(_servicoNFSe.URLCancelarNfse);
            var client = new NFSe_Services_DBSeller_2_04.DBSellerPortClient(binding, endpointAdress);
            client.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string response = client.CancelarNfse(xmlDoc.InnerXml);
            client.Close();
            return response;
        }       
       
    }
}
