/*
 * Sends already-built XML documents to the provider's SOAP service and returns each raw response
 * string. The constructor stores the service settings and client certificate and applies the
 * process-wide security protocol setup. Each of the three calls builds a BasicHttpBinding with
 * transport security and certificate authentication, points it at a different URL from
 * SIS_ServicoNFSe and passes the document's InnerXml with an empty first argument. It closes the
 * client and then returns the response.
 */
using Jalritor.NFS_e.NFSe_Services_SystemPro_2_01;
using Jalritor.NFS_e.UtilNfse;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.Xml;
using Entities = Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e.SystemPro_2_01
{
    internal class Transmissao
    {
        private X509Certificate2 _certificado;
        private Entities.SIS_ServicoNFSe _servicoNFSe;

        internal Transmissao(Entities.SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
            // Runs on every construction, before any request can be made through this instance.
            ProtocoloSeguranca.DefineProtocoloSeguranca();
        }

        /// <summary>
        /// Transmite o XML gerado
        /// </summary>
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding bind = new BasicHttpBinding();
            // Transport mode sends over HTTPS, and the certificate set below is presented as the
            // TLS client credential.
            bind.Security.Mode = BasicHttpSecurityMode.Transport;
            bind.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

            EndpointAddress end = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);

            NfseService_HomologClient wsProxy = new NfseService_HomologClient(bind, end);
            wsProxy.ClientCredentials.ClientCertificate.Certificate = _certificado as X509Certificate2;
            // InnerXml serializes the whole document, including any signature added before
            // sending.
            string RetornoWebService = wsProxy.GerarNfse("", xmlDoc.InnerXml);
            wsProxy.Close();

            return RetornoWebService;
        }
        
        internal string ConsultarNFSeFaixa(XmlDocument xmlDoc)
        {
            BasicHttpBinding bind = new BasicHttpBinding();
            bind.Security.Mode = BasicHttpSecurityMode.Transport;
            bind.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

            // The range query is sent to the address configured as URLConsultarLoteRPS.
            EndpointAddress end = new EndpointAddress(_servicoNFSe.URLConsultarLoteRPS);

            NfseService_HomologClient wsProxy = new NfseService_HomologClient(bind, end);
            wsProxy.ClientCredentials.ClientCertificate.Certificate = _certificado as X509Certificate2;
            string RetornoWebService = wsProxy.ConsultarNfseFaixa("", xmlDoc.InnerXml);
            wsProxy.Close();
            return RetornoWebService;
        }

        internal string Cancelar(XmlDocument xmlDoc)
        {
            BasicHttpBinding bind = new BasicHttpBinding();
            bind.Security.Mode = BasicHttpSecurityMode.Transport;
            bind.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

            // The cancellation is sent to URLCancelarNfse. Its response is parsed by
            // CancelarNFSe.ProcessaRetorno.
            EndpointAddress end = new EndpointAddress(_servicoNFSe.URLCancelarNfse);

            NfseService_HomologClient wsProxy = new NfseService_HomologClient(bind, end);
            wsProxy.ClientCredentials.ClientCertificate.Certificate = _certificado as X509Certificate2;
            string RetornoWebService = wsProxy.CancelarNfse("", xmlDoc.InnerXml);
            wsProxy.Close();

            return RetornoWebService;
        }
     
    }
}
