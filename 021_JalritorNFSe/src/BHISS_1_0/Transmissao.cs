using Jalritor.NFS_e.Entidade;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.Xml;
using Jalritor.NFS_e.NFSe_Services_BHISS_1_0;

namespace Jalritor.NFS_e.BHISS_1_0
{
    /// <summary>
    /// Calls the city's SOAP service. Each operation opens a client with the issuer's certificate,
    /// sends the fixed header and the request XML as plain strings, and returns the raw reply text.
    /// </summary>
    internal class Transmissao
    {
        private X509Certificate2 _certificado;      
        private SIS_ServicoNFSe _servicoNFSe;

        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            // The certificate is used as the TLS client certificate, so it must include its
            // private key for the handshake to succeed.
            _certificado = certificado;            
            _servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// Cabeçalho para envios na prefeitura de Belo Horizonte, pois eles exigem um cabeçalho  no XML, diferente das outras  que tem uma nativamente pelo objeto do SOAP.
        /// </summary>
        private string Cabecalho()
        {
            //Geral
            string cabecalho = string.Empty;
            cabecalho = "<cabecalho xmlns=\"http://www.abrasf.org.br/nfse.xsd\" versao=\"1.00\">";
            // The spaces inside the header are sent as they are. The service receives this exact
            // text.
            cabecalho += "      <versaoDados>1.00</versaoDados>";
            cabecalho += "</cabecalho>";
            return cabecalho;
        }

        /// <summary>
        /// Envia o XML de processar Lote Rps e retorna a string do resultado do envio do lote rps
        /// </summary>
        /// <param name="xmlDoc">XML gerado pelo sistema que será enviado</param>
        /// <returns></returns>
        internal string EnviarLoteRpsEnvio(System.Xml.XmlDocument xmlDoc)
        {
            // A new binding and client are built on every call. A failure at any step throws to
            // the caller, and Close is not reached.
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            // Transport mode means HTTPS. The address from the service configuration must
            // therefore be an https URL, or WCF rejects it.
            basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            basicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

            EndpointAddress endpointAddress = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);

            string cabecalho = this.Cabecalho();
            nfseClient nfseClient = new nfseClient(basicHttpBinding, endpointAddress);
            nfseClient.ClientCredentials.ClientCertificate.Certificate = _certificado;
            // InnerXml sends the document without its XML declaration, as the text the service
            // validates against its schema.
            string retorno = nfseClient.RecepcionarLoteRps(cabecalho, xmlDoc.InnerXml);  
            nfseClient.Close();
            return retorno;
        }

        /// <summary>
        /// Envia o XML de consultar situação Lote Rps e retorna a string do resultado do envio do consulta situação do lote rps
        /// </summary>
        /// <param name="xmlDoc">XML gerado pelo sistema que será enviado</param>
        /// <returns></returns>
        internal string ConsultarSituacaoLoteRpsEnvio(System.Xml.XmlDocument xmlDoc)
        {
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            basicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

            // Every operation has its own configured address, so each URL field must be filled for
            // the operations that use it.
            EndpointAddress endpointAddress = new EndpointAddress(_servicoNFSe.URLConsultarSituacaoLoteRPS);

            string cabecalho = this.Cabecalho();
            nfseClient nfseClient = new nfseClient(basicHttpBinding, endpointAddress);
            nfseClient.ClientCredentials.ClientCertificate.Certificate = _certificado;
            // The reply is returned unparsed. Stripping characters and parsing happen in the
            // caller.
            string retorno = nfseClient.ConsultarSituacaoLoteRps(cabecalho, xmlDoc.InnerXml);
            nfseClient.Close();
            return retorno;
        }
        
        /// <summary>
        /// Envia o XML de consultar NFe por RPS e retorna a string do resultado do RPS referente a NFSe emitida.
        /// </summary>
        /// <param name="xmlDoc">XML gerado pelo sistema que será enviado</param>
        /// <returns></returns>
        internal string ConsultarNFSeRpsEnvio(System.Xml.XmlDocument xmlDoc)
        {
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            basicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

            EndpointAddress endpointAddress = new EndpointAddress(_servicoNFSe.URLConsultarNfsePorRPS);

            string cabecalho = this.Cabecalho();
            nfseClient nfseClient = new nfseClient(basicHttpBinding, endpointAddress);
            nfseClient.ClientCredentials.ClientCertificate.Certificate = _certificado;
            string retorno = nfseClient.ConsultarNfsePorRps(cabecalho, xmlDoc.InnerXml);
            nfseClient.Close();
            return retorno;
        }
        
        /// <summary>
        /// Envia o XML de consultar lote rps e retorna a string do resultado referente a NFSe emitida.
        /// </summary>
        /// <param name="xmlDoc">XML gerado pelo sistema que será enviado</param>
        /// <returns></returns>
        internal string ConsultarLoteRPSEnvio(System.Xml.XmlDocument xmlDoc)
        {
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            basicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

            // Building the header before the endpoint makes no difference, because the two do not
            // depend on each other.
            string cabecalho = this.Cabecalho();
            EndpointAddress endpointAddress = new EndpointAddress(_servicoNFSe.URLConsultarLoteRPS);

            nfseClient nfseClient = new nfseClient(basicHttpBinding, endpointAddress);
            nfseClient.ClientCredentials.ClientCertificate.Certificate = _certificado;
            string retorno = nfseClient.ConsultarLoteRps(cabecalho, xmlDoc.InnerXml);
            nfseClient.Close();
            return retorno;
        }

        /// <summary>
        /// Envia o XML de cancelamento da NFSe e retorna a string do resultado do cancelamento
        /// </summary>
        /// <param name="xmlDoc">XML gerado pelo sistema que será enviado</param>
        /// <returns></returns>
        internal string Cancelar(System.Xml.XmlDocument xmlDoc)
        {
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            basicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

            EndpointAddress endpointAddress = new EndpointAddress(_servicoNFSe.URLCancelarNfse);

            string cabecalho = this.Cabecalho();
            nfseClient nfseClient = new nfseClient(basicHttpBinding, endpointAddress);
            nfseClient.ClientCredentials.ClientCertificate.Certificate = _certificado;
            // The same certificate that signs queries also authenticates cancellation. The service
            // receives no other credential.
            string retorno = nfseClient.CancelarNfse(cabecalho, xmlDoc.InnerXml);
            nfseClient.Close();
            return retorno;
        }
    }
}
