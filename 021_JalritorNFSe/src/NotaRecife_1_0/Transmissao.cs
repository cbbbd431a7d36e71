/*
 * Wraps the four SOAP operations of the Nfse_v01 service client used for this municipality. Every
 * method builds a fresh BasicHttpBinding with transport security and certificate client
 * credentials, points it at the URL for that operation taken from SIS_ServicoNFSe, sends the
 * document's InnerXml as a string and closes the client. The only state is the certificate and
 * service configuration given to the constructor, so each call opens and closes its own client.
 */
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using System.ServiceModel.Description;
using System.ServiceModel.Channels;

namespace Jalritor.NFS_e.NotaRecife_1_0 {
    class Transmissao {
        private X509Certificate2 _certificado;
        private SIS_ServicoNFSe _servicoNFSe;
        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado) {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// Sends a batch to URLRecepcionarLoteRPS; the other methods differ only in the URL
        /// property and the client operation called.
        /// </summary>
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc) {
            //Instancia métodos do serviço WEB da prefeitura do Recife
            System.ServiceModel.BasicHttpBinding binding = new System.ServiceModel.BasicHttpBinding();
            // Transport mode runs the call over HTTPS, so the configured URL must use the https
            // scheme or WCF rejects the endpoint.
            binding.Security.Mode = BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Certificate;

            //Endereço do serviço
            System.ServiceModel.EndpointAddress endPoint = new System.ServiceModel.EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);

            NFSe_Services_NotaRecife_1_0.Nfse_v01SoapClient clientNfse = new NFSe_Services_NotaRecife_1_0.Nfse_v01SoapClient(binding, endPoint);

            // The certificate has to be assigned before the first operation call, which opens the
            // channel; after that the client credentials can no longer be changed.
            clientNfse.ClientCredentials.ClientCertificate.Certificate = _certificado;
            var retorno = clientNfse.RecepcionarLoteRps(xmlDoc.InnerXml);
            // Close is reached only when the call returns; an exception from the service call
            // propagates to the caller.
            clientNfse.Close();

            return retorno.ToString();
        }
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc) {
            System.ServiceModel.BasicHttpBinding binding = new System.ServiceModel.BasicHttpBinding();
            binding.Security.Mode = BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Certificate;

            //Endereço do serviço
            System.ServiceModel.EndpointAddress endPoint = new System.ServiceModel.EndpointAddress(_servicoNFSe.URLConsultarLoteRPS);

            NFSe_Services_NotaRecife_1_0.Nfse_v01SoapClient clientNfse = new NFSe_Services_NotaRecife_1_0.Nfse_v01SoapClient(binding, endPoint);

            clientNfse.ClientCredentials.ClientCertificate.Certificate = _certificado;
            var retorno = clientNfse.ConsultarLoteRps(xmlDoc.InnerXml);
            clientNfse.Close();

            return retorno.ToString();
        }
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc) {

            System.ServiceModel.BasicHttpBinding binding = new System.ServiceModel.BasicHttpBinding();
            binding.Security.Mode = BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Certificate;

            //Endereço do serviço
            System.ServiceModel.EndpointAddress endPoint = new System.ServiceModel.EndpointAddress(_servicoNFSe.URLConsultarNfsePorRPS);

            NFSe_Services_NotaRecife_1_0.Nfse_v01SoapClient clientNfse = new NFSe_Services_NotaRecife_1_0.Nfse_v01SoapClient(binding, endPoint);

            clientNfse.ClientCredentials.ClientCertificate.Certificate = _certificado;
            var retorno = clientNfse.ConsultarNfsePorRps(xmlDoc.InnerXml);
            clientNfse.Close();

            // ConsultarNfsePorRps already returns a string, so the reply is passed back as is.
            return retorno;
        }
        /// <summary>
        /// Cancellation uses URLCancelarNfse and the same certificate binding as the queries.
        /// </summary>
        internal string Cancelar(XmlDocument xmlDoc) {
            
            System.ServiceModel.BasicHttpBinding binding = new System.ServiceModel.BasicHttpBinding();
            binding.Security.Mode = BasicHttpSecurityMode.Transport;
            binding.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Certificate;

            //Endereço do serviço
            System.ServiceModel.EndpointAddress endPoint = new System.ServiceModel.EndpointAddress(_servicoNFSe.URLCancelarNfse);

            NFSe_Services_NotaRecife_1_0.Nfse_v01SoapClient clientNfse = new NFSe_Services_NotaRecife_1_0.Nfse_v01SoapClient(binding, endPoint);
            
            clientNfse.ClientCredentials.ClientCertificate.Certificate = _certificado;
            var retorno = clientNfse.CancelarNfse(xmlDoc.InnerXml);
            clientNfse.Close();

            return retorno.ToString();
        }
    }
}
