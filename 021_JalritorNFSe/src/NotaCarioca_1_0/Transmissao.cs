/*
 * Sends already-built request XML to the municipal SOAP web service, one method per operation: lot
 * submission, lot status, invoice by RPS, lot query and cancellation. Each call builds a new
 * BasicHttpBinding with transport security and client-certificate authentication, points a new
 * NfseSoapClient at a URL from the SIS_ServicoNFSe configuration, sends the document's InnerXml as
 * a string and returns the raw response string unparsed. The certificate and configuration come in
 * through the constructor and are shared by every call on the instance; ConsultasNFSe creates a
 * new instance for each query.
 */
using Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e.NotaCarioca_1_0
{
    internal class Transmissao
    {
        /// <summary>
        /// Client certificate presented in the TLS handshake of every request sent by this
        /// instance.
        /// </summary>
        private System.Security.Cryptography.X509Certificates.X509Certificate2 _certificado;
        /// <summary>
        /// Supplies the endpoint URL for each operation; every method reads the URL when it is
        /// called.
        /// </summary>
        private SIS_ServicoNFSe _servicoNFSe;

        internal Transmissao(SIS_ServicoNFSe servicoNFSe, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado)
        {
            this._certificado = certificado;
            this._servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// Sends a lot of RPS for processing and returns the service's raw reply, which the caller
        /// parses for its protocol or errors.
        /// </summary>
        internal string EnviarLoteRpsEnvio(System.Xml.XmlDocument xmlDoc)
        {
            System.ServiceModel.BasicHttpBinding servicoBinding = new System.ServiceModel.BasicHttpBinding();
            // Transport mode runs the call over HTTPS, and the Certificate credential type makes
            // the client authenticate with the certificate assigned below.
            servicoBinding.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport;
            servicoBinding.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Certificate;            

            System.ServiceModel.EndpointAddress servicoEndPoint = new System.ServiceModel.EndpointAddress(this._servicoNFSe.URLRecepcionarLoteRPS);
            NFSe_Services_NotaCarioca_1_0.NfseSoapClient servicoClient = new NFSe_Services_NotaCarioca_1_0.NfseSoapClient(servicoBinding, servicoEndPoint);
            // The certificate is set before the first call opens the channel, and without it the
            // certificate-authenticated binding has no credential to present.
            servicoClient.ClientCredentials.ClientCertificate.Certificate = this._certificado;
            
            // The request goes out as a string argument rather than as an XML element, so the
            // service receives the serialized text exactly as InnerXml produces it.
            string xmlRetorno = servicoClient.RecepcionarLoteRps(xmlDoc.InnerXml);
            // Each client is closed after its single call; no channel is kept between operations.
            servicoClient.Close();
            return xmlRetorno;
        }

        /// <summary>
        /// Sends the lot-status request built by ConsultasNFSe and returns the raw reply containing
        /// Situacao or error codes.
        /// </summary>
        internal string ConsultarSituacaoLoteRpsEnvio(System.Xml.XmlDocument xmlDoc)
        {
            System.ServiceModel.BasicHttpBinding servicoBinding = new System.ServiceModel.BasicHttpBinding();
            servicoBinding.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport;
            servicoBinding.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Certificate;

            System.ServiceModel.EndpointAddress servicoEndPoint = new System.ServiceModel.EndpointAddress(this._servicoNFSe.URLConsultarSituacaoLoteRPS);
            NFSe_Services_NotaCarioca_1_0.NfseSoapClient servicoClient = new NFSe_Services_NotaCarioca_1_0.NfseSoapClient(servicoBinding, servicoEndPoint);
            servicoClient.ClientCredentials.ClientCertificate.Certificate = this._certificado;
            string xmlRetorno = servicoClient.ConsultarSituacaoLoteRps(xmlDoc.InnerXml);
            servicoClient.Close();
            return xmlRetorno;
        }

        /// <summary>
        /// Sends the invoice-by-RPS request and returns the raw reply that
        /// ProcessaRetorno_NFSePorRPS reads for InfNfse.
        /// </summary>
        internal string ConsultarNFSeRpsEnvio(System.Xml.XmlDocument xmlDoc)
        {
            System.ServiceModel.BasicHttpBinding servicoBinding = new System.ServiceModel.BasicHttpBinding();
            servicoBinding.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport;
            servicoBinding.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Certificate;

            System.ServiceModel.EndpointAddress servicoEndPoint = new System.ServiceModel.EndpointAddress(this._servicoNFSe.URLConsultarSituacaoLoteRPS);
            NFSe_Services_NotaCarioca_1_0.NfseSoapClient servicoClient = new NFSe_Services_NotaCarioca_1_0.NfseSoapClient(servicoBinding, servicoEndPoint);
            servicoClient.ClientCredentials.ClientCertificate.Certificate = this._certificado;
            string xmlRetorno = servicoClient.ConsultarNfsePorRps(xmlDoc.InnerXml);
            servicoClient.Close();
            return xmlRetorno;
        }

        /// <summary>
        /// Sends the lot query by protocol and returns the raw reply, which ConsultasNFSe reads
        /// with the lot-status parser.
        /// </summary>
        internal string ConsultarLoteRPSEnvio(System.Xml.XmlDocument xmlDoc)
        {
            System.ServiceModel.BasicHttpBinding servicoBinding = new System.ServiceModel.BasicHttpBinding();
            servicoBinding.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport;
            servicoBinding.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Certificate;

            System.ServiceModel.EndpointAddress servicoEndPoint = new System.ServiceModel.EndpointAddress(this._servicoNFSe.URLConsultarLoteRPS);
            NFSe_Services_NotaCarioca_1_0.NfseSoapClient servicoClient = new NFSe_Services_NotaCarioca_1_0.NfseSoapClient(servicoBinding, servicoEndPoint);
            servicoClient.ClientCredentials.ClientCertificate.Certificate = this._certificado;
            string xmlRetorno = servicoClient.ConsultarLoteRps(xmlDoc.InnerXml);
            servicoClient.Close();
            return xmlRetorno;
        }

        /// <summary>
        /// Sends a cancellation request to the configured cancellation URL and returns the raw
        /// reply for the caller to read.
        /// </summary>
        internal string Cancelar(System.Xml.XmlDocument xmlDoc)
        {
            System.ServiceModel.BasicHttpBinding servicoBinding = new System.ServiceModel.BasicHttpBinding();
            servicoBinding.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport;
            servicoBinding.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Certificate;

            System.ServiceModel.EndpointAddress servicoEndPoint = new System.ServiceModel.EndpointAddress(this._servicoNFSe.URLCancelarNfse);
            NFSe_Services_NotaCarioca_1_0.NfseSoapClient servicoClient = new NFSe_Services_NotaCarioca_1_0.NfseSoapClient(servicoBinding, servicoEndPoint);
            servicoClient.ClientCredentials.ClientCertificate.Certificate = this._certificado;

            string xmlRetorno = servicoClient.CancelarNfse(xmlDoc.InnerXml);
            servicoClient.Close();
            return xmlRetorno;
        }
    }
}
