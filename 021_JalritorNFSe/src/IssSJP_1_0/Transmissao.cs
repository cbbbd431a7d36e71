/*
 * Sends request XML to the municipal SOAP service through the generated nfseClient and returns the
 * raw reply string. Each of the four methods builds its own binding with HTTPS transport security
 * and client-certificate authentication and points it at one URL from the service settings. It
 * passes the document's full text as the second call argument, with an empty first argument, and
 * closes the client before returning. Only the two fields set in the constructor are shared
 * between calls.
 */
using System.ServiceModel;
using System.Xml;
using System.Net;
using Jalritor.NFS_e.Entidade;
using System.Security.Cryptography.X509Certificates;
using System.Xml.Serialization;
using Jalritor.NFS_e.NFSe_Services_IssSJP_1_0;

namespace Jalritor.NFS_e.IssSJP_1_0
{
    class Transmissao
    {
        /// <summary>
        /// Supplies one endpoint URL per operation.
        /// </summary>
        private SIS_ServicoNFSe _servicoNFSe;

        /// <summary>
        /// The certificate every client built here presents during the TLS handshake.
        /// </summary>
        private X509Certificate2 _certificado;

        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            this._certificado = certificado;
            this._servicoNFSe = servicoNFSe;
        }

        #region Lote de RPS

        /// <summary>
        /// Enviar o XML para transmissão dos RPS e que retorna um número de protocolo para consulta
        /// </summary>
        /// <returns>Retorno do enviado</returns>
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            // ServicePointManager.SecurityProtocol is process-wide, so this setting forces TLS 1.2
            // on later ServicePointManager-based connections in the whole process, not only on
            // this call.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            // Transport mode needs an https URL, and certificate credentials need the certificate
            // assigned before the call is made.
            basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            basicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            EndpointAddress endpoint = new EndpointAddress(this._servicoNFSe.URLRecepcionarLoteRPS);

            nfseClient objClient = new nfseClient(basicHttpBinding, endpoint);
            objClient.ClientCredentials.ClientCertificate.Certificate = this._certificado;

            // The document's InnerXml is its whole serialized text, declaration included, so the
            // service receives the request exactly as it was saved.
            string resposta = objClient.RecepcionarLoteRpsV3("", xmlDoc.InnerXml);

            // A new client is opened and closed for each call; nothing is reused between requests.
            objClient.Close();			
			
            return resposta;
        }

        #endregion

        #region Consulta do Lote

        /// <summary>
        /// Consultar a situação do lote de RPS
        /// </summary>
        /// <returns>Retorno do processado</returns>
        internal string ConsultarSituacaoLoteRpsEnvio(XmlDocument xmlDoc)
        {
            // Same setup as the batch send; only the endpoint URL and the operation called differ,
            // and the two methods below repeat the pattern.
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            basicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            EndpointAddress endpoint = new EndpointAddress(this._servicoNFSe.URLConsultarSituacaoLoteRPS);

            nfseClient objClient = new nfseClient(basicHttpBinding, endpoint);
            objClient.ClientCredentials.ClientCertificate.Certificate = this._certificado;

            string resposta = objClient.ConsultarSituacaoLoteRpsV3("", xmlDoc.InnerXml);

            objClient.Close();

            return resposta;
        }

        #endregion

        #region Consultar NFSe Rps
        /// <summary>
        /// Consultar a NFSe por RPS
        /// </summary>
        /// <returns>Retorno do processado</returns>
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            basicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            // Endpoint used for the query by RPS.
            EndpointAddress endpoint = new EndpointAddress(this._servicoNFSe.URLConsultarNfsePorRPS);

            nfseClient objClient = new nfseClient(basicHttpBinding, endpoint);
            objClient.ClientCredentials.ClientCertificate.Certificate = this._certificado;

            string resposta = objClient.ConsultarNfsePorRpsV3("", xmlDoc.InnerXml);

            objClient.Close();

            return resposta;
        }

        #endregion

        #region Consulta do Lote - Data

        /// <summary>
        /// Consultar o lote de RPS
        /// </summary>
        /// <returns>Retorno do processado</returns>
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            basicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            // Endpoint used for the batch query by protocol.
            EndpointAddress endpoint = new EndpointAddress(this._servicoNFSe.URLConsultarLoteRPS);

            nfseClient objClient = new nfseClient(basicHttpBinding, endpoint);
            objClient.ClientCredentials.ClientCertificate.Certificate = this._certificado;

            string resposta = objClient.ConsultarLoteRpsV3("", xmlDoc.InnerXml);

            objClient.Close();

            return resposta;
        }

        #endregion
    }
}
