/*
 * Sends NFSe XML requests to the municipal SOAP endpoints and returns each raw response string.
 * Every method builds its own BasicHttpBinding with transport security and client-certificate
 * authentication, and takes its endpoint URL from the service configuration. It then sends the
 * fixed header and the document's InnerXml through that operation's generated client and closes
 * it. Instances hold only the certificate and the configuration; ConsultasNFSe creates a new one
 * for each query.
 */
using Jalritor.NFS_e.Entidade;
using System.Xml;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;

namespace Jalritor.NFS_e.Abaco_1_0
{
    /// <summary>
    /// Transmite para o serviço
    /// </summary>
    class Transmissao
    {
        /// <summary>
        /// Presented as the TLS client certificate on every call made by this instance.
        /// </summary>
        private X509Certificate2 _certificado;
        /// <summary>
        /// Supplies a separate endpoint URL for each operation: reception, situation, by RPS, lote
        /// and cancellation.
        /// </summary>
        private SIS_ServicoNFSe _servicoNFSe;

        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// Every operation sends the same fixed header text, with the spaces inside it kept as
        /// written.
        /// </summary>
        private string Cabecalho()
        {
            string cabecalho = string.Empty;
            cabecalho = @"<cabecalho versao=""201001"">";
            cabecalho += @"      <versaoDados>V2010</versaoDados>";
            cabecalho += @"</cabecalho>";
            return cabecalho;
        }

        /// <summary>
        /// Envia o lote
        /// </summary>
        /// <param name="xmlDoc"></param>
        /// <returns></returns>
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            // configuração do webservice e do endpoint
            var myBinding = new BasicHttpBinding();
            // With Transport mode, WCF accepts only https endpoint addresses, so each configured
            // URL must use https.
            myBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            myBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            var myEndpoint = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);

            string cabecalho = Cabecalho();

            // chamar o serviço passando os parametros
            var soapClient = new NFSe_Services_Abaco_1_0_RecepcionarLoteRPS.RecepcionarLoteRPSSoapPortClient(myBinding, myEndpoint);
            // The certificate is set before the first call, because client credentials become
            // read-only once the channel opens.
            soapClient.ClientCredentials.ClientCertificate.Certificate = _certificado;

            // The header and body travel as two string arguments of Execute rather than as SOAP
            // XML nodes.
            var retornoWS = soapClient.Execute(cabecalho, xmlDoc.InnerXml);
            // Close ends the channel only after a response has been received.
            soapClient.Close();

            return retornoWS;
        }

        /// <summary>
        /// Consulta a Situação do Lote
        /// </summary>
        /// <param name="xmlDoc"></param>
        /// <returns></returns>
        internal string ConsultarSituacaoLoteRpsEnvio(XmlDocument xmlDoc)
        {
            // configuração do webservice e do endpoint
            var myBinding = new BasicHttpBinding();
            myBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            myBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            // Only the endpoint URL and the generated client type differ from the reception
            // method.
            var myEndpoint = new EndpointAddress(_servicoNFSe.URLConsultarSituacaoLoteRPS);

            string cabecalho = Cabecalho();

            // chamar o serviço passando os parametros
            var soapClient = new NFSe_Services_Abaco_1_0_ConsultarSituacaoLoteRPS.ConsultarSituacaoLoteRpsSoapPortClient(myBinding, myEndpoint);
            soapClient.ClientCredentials.ClientCertificate.Certificate = _certificado;
            // The raw response string is returned unchanged; ConsultasNFSe cleans it before
            // parsing.
            var retornoWS = soapClient.Execute(cabecalho, xmlDoc.InnerXml);
            soapClient.Close();

            return retornoWS;
        }

        /// <summary>
        /// Consulta NFSe por RPS
        /// </summary>
        /// <param name="xmlDoc"></param>
        /// <returns></returns>
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            // configuração do webservice e do endpoint
            var myBinding = new BasicHttpBinding();
            myBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            myBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            // The by-RPS query uses its own URL from the configuration.
            var myEndpoint = new EndpointAddress(_servicoNFSe.URLConsultarNfsePorRPS);

            string cabecalho = Cabecalho();

            // chamar o serviço passando os parametros
            var soapClient = new NFSe_Services_Abaco_1_0_ConsultarNFSePorRPS.ConsultarNfsePorRpsSoapPortClient(myBinding, myEndpoint);
            soapClient.ClientCredentials.ClientCertificate.Certificate = _certificado;
            var retornoWS = soapClient.Execute(cabecalho, xmlDoc.InnerXml);
            soapClient.Close();

            return retornoWS;
        }

        /// <summary>
        /// Consulta lote Rps
        /// </summary>
        /// <param name="xmlDoc"></param>
        /// <returns></returns>
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {
            // configuração do webservice e do endpoint
            var myBinding = new BasicHttpBinding();
            myBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            myBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            // The lote RPS query also has a separate URL, even though its response is handled like
            // the situation query.
            var myEndpoint = new EndpointAddress(_servicoNFSe.URLConsultarLoteRPS);

            string cabecalho = Cabecalho();

            // chamar o serviço passando os parametros
            var soapClient = new NFSe_Services_Abaco_1_0_ConsultarLoteRPS.ConsultarLoteRpsSoapPortClient(myBinding, myEndpoint);
            soapClient.ClientCredentials.ClientCertificate.Certificate = _certificado;
            var retornoWS = soapClient.Execute(cabecalho, xmlDoc.InnerXml);
            soapClient.Close();

            return retornoWS;
        } 

        /// <summary>
        /// Cancelar Nfse
        /// </summary>
        /// <param name="xmlDoc"></param>
        /// <returns></returns>
        internal string Cancelar(XmlDocument xmlDoc)
        {
            // configuração do webservice e do endpoint
            var myBinding = new BasicHttpBinding();
            myBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            myBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            // Cancellation uses the same binding, header and certificate as the queries, with its
            // own URL and client.
            var myEndpoint = new EndpointAddress(_servicoNFSe.URLCancelarNfse);

            string cabecalho = Cabecalho();

            // chamar o serviço passando os parametros
            var soapClient = new NFSe_Services_Abaco_1_0_CancelarNFSe.CancelarNfseSoapPortClient(myBinding, myEndpoint);
            soapClient.ClientCredentials.ClientCertificate.Certificate = _certificado;
            var retornoWS = soapClient.Execute(cabecalho, xmlDoc.InnerXml);
            soapClient.Close();

            return retornoWS;
        }
    }
}
