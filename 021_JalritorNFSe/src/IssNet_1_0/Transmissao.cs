/*
 * Each method sends one signed XML document to one ISSNet SOAP operation and returns the server's
 * reply as a raw string, without parsing it. Every call builds a new BasicHttpBinding and
 * ServicosSoapClient aimed at the URL that the service entity gives for that operation. The
 * constructor stores the service entity and the certificate that all the methods share. When the
 * URL contains "https", the binding switches to transport security with client-certificate
 * authentication, and the stored certificate is attached to the client. The XML goes to the server
 * as the document's InnerXml string.
 */
using Jalritor.NFS_e.IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio;
using Jalritor.NFS_e.IssNet_1_0.Serializacao.servico_consultar_lote_rps_envio;
using Jalritor.NFS_e.IssNet_1_0.Serializacao.servico_consultar_nfse_rps_envio;
using Jalritor.NFS_e.NFSe_Services_IssNet_1_0;
using System;
using System.Xml;
using System.ServiceModel;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.NFS_e.IssNet_1_0
{
    internal class Transmissao
    {
        /// <summary>
        /// Attached to the client only on the https path; over plain http it is never sent.
        /// </summary>
        private X509Certificate2 _certificado;
        /// <summary>
        /// Supplies a separate endpoint URL for each operation, so each method reads its own
        /// property.
        /// </summary>
        private Entidade.SIS_ServicoNFSe _servicoNFSe;

        internal Transmissao(Entidade.SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding binding = new BasicHttpBinding();
            binding.Name = "Mozilla/4.0 (compatible; ERP360 2023.03.07.18.01.49.31218 ; ADVPL WSDL Client 1.120703)";

            // This is a substring test anywhere in the URL, not a parse of the scheme. The same
            // test is repeated below for the certificate, so the two decisions always agree.
            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
            {
                // ServicePointManager.SecurityProtocol is a process-wide static, so this sets TLS
                // 1.2 for every later connection in the process, not just this client.
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
                // Transport mode with a Certificate credential type makes the TLS handshake
                // present a client certificate; the certificate itself can only be assigned on the
                // client after it is built.
                binding.Security.Mode = BasicHttpSecurityMode.Transport;
                binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            }

            EndpointAddress address = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);
            ServicosSoapClient client = new ServicosSoapClient(binding, address);

            // The certificate is set only when the binding was switched to Certificate credentials
            // above.
            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
                client.ClientCredentials.ClientCertificate.Certificate = _certificado;

            // The call is synchronous. A fault or communication exception goes straight to the
            // caller, and nothing here retries or wraps it.
            string result = client.RecepcionarLoteRps(xmlDoc.InnerXml);
            client.Close();
            return result;
        }

        /// <summary>
        /// Follows the same steps as EnviarLoteRpsEnvio, using URLConsultarSituacaoLoteRPS and the
        /// ConsultarSituacaoLoteRPS operation.
        /// </summary>
        internal string ConsultarSituacaoLoteRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding binding = new BasicHttpBinding();
            binding.Name = "Mozilla/4.0 (compatible; ERP360 2023.03.07.18.01.49.31218 ; ADVPL WSDL Client 1.120703)";

            if (_servicoNFSe.URLConsultarSituacaoLoteRPS.Contains("https"))
            {
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
                binding.Security.Mode = BasicHttpSecurityMode.Transport;
                binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            }

            EndpointAddress address = new EndpointAddress(_servicoNFSe.URLConsultarSituacaoLoteRPS);
            ServicosSoapClient client = new ServicosSoapClient(binding, address);

            if (_servicoNFSe.URLConsultarSituacaoLoteRPS.Contains("https"))
                client.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string result = client.ConsultarSituacaoLoteRPS(xmlDoc.InnerXml);
            client.Close();
            return result;
        }

        /// <summary>
        /// Follows the same steps, using URLConsultarNfsePorRPS and the ConsultarNFSePorRPS
        /// operation.
        /// </summary>
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding binding = new BasicHttpBinding();
            binding.Name = "Mozilla/4.0 (compatible; ERP360 2023.03.07.18.01.49.31218 ; ADVPL WSDL Client 1.120703)";

            if (_servicoNFSe.URLConsultarNfsePorRPS.Contains("https"))
            {
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
                binding.Security.Mode = BasicHttpSecurityMode.Transport;
                binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            }

            EndpointAddress address = new EndpointAddress(_servicoNFSe.URLConsultarNfsePorRPS);
            ServicosSoapClient client = new ServicosSoapClient(binding, address);

            if (_servicoNFSe.URLConsultarNfsePorRPS.Contains("https"))
                client.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string result = client.ConsultarNFSePorRPS(xmlDoc.InnerXml);
            client.Close();
            return result;
        }

        /// <summary>
        /// Follows the same steps, using URLConsultarLoteRPS and the ConsultarLoteRps operation.
        /// </summary>
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding binding = new BasicHttpBinding();
            binding.Name = "Mozilla/4.0 (compatible; ERP360 2023.03.07.18.01.49.31218 ; ADVPL WSDL Client 1.120703)";

            if (_servicoNFSe.URLConsultarLoteRPS.Contains("https"))
            {
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
                binding.Security.Mode = BasicHttpSecurityMode.Transport;
                binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            }

            EndpointAddress address = new EndpointAddress(_servicoNFSe.URLConsultarLoteRPS);
            ServicosSoapClient client = new ServicosSoapClient(binding, address);

            if (_servicoNFSe.URLConsultarLoteRPS.Contains("https"))
                client.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string result = client.ConsultarLoteRps(xmlDoc.InnerXml);
            client.Close();
            return result;
        }

        /// <summary>
        /// Follows the same steps, using URLCancelarNfse and the CancelarNfse operation.
        /// </summary>
        internal string Cancelar(XmlDocument xmlDoc)
        {
            BasicHttpBinding binding = new BasicHttpBinding();
            binding.Name = "Mozilla/4.0 (compatible; ERP360 2023.03.07.18.01.49.31218 ; ADVPL WSDL Client 1.120703)";

            if (_servicoNFSe.URLCancelarNfse.Contains("https"))
            {
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
                binding.Security.Mode = BasicHttpSecurityMode.Transport;
                binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            }

            EndpointAddress address = new EndpointAddress(_servicoNFSe.URLCancelarNfse);
            ServicosSoapClient client = new ServicosSoapClient(binding, address);

            if (_servicoNFSe.URLCancelarNfse.Contains("https"))
                client.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string result = client.CancelarNfse(xmlDoc.InnerXml);

            client.Close();

            return result;
        }
    }
}
