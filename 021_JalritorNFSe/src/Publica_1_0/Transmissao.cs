/*
 * Sends signed NFSe XML to the municipal web service through the generated ServicesClient proxy,
 * with one method for each operation: lot reception, lot status, NFSe by RPS, lot contents and
 * cancellation. Each call builds a fresh BasicHttpBinding and points it at that operation's URL
 * from SIS_ServicoNFSe. It sends the document's InnerXml as a string and returns the reply string
 * untouched. In every method, transport security and the client certificate are switched on by
 * URLRecepcionarLoteRPS containing "https", not by the URL being called. The certificate and
 * service configuration are fixed at construction and shared by all calls.
 */
using System;
using System.Linq;
using System.Xml;
using System.ServiceModel;
using Evvavex.Util;
using Jalritor.NFS_e.UtilNfse;
using System.Security.Cryptography.X509Certificates;
using Evvavex.Cryptography;
using Jalritor.NFS_e.Publica_1_0.Serializacao.servico_nfse;
using System.Net;
using Jalritor.NFS_e.NFSe_Services_Publica_1_0;

namespace Jalritor.NFS_e.Publica_1_0
{
    /// <summary>
    /// ConsultasNFSe creates one instance for each query and makes a single call with it.
    /// </summary>
    class Transmissao
    {

        #region Atributos ....................................................................
        /// <summary>
        /// Presented as the TLS client certificate only when the https condition holds; the XML is
        /// already signed by the caller.
        /// </summary>
        private X509Certificate2 _certificado;
        private Jalritor.NFS_e.Entidade.SIS_ServicoNFSe _servicoNFSe;
        #endregion ...........................................................................

        #region Construtor ...................................................................
        internal Transmissao(Jalritor.NFS_e.Entidade.SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }
        #endregion ...........................................................................

        #region EnviarLoteRpsEnvio ............................................................
        /// <summary>
        /// This is the only method whose https check and endpoint use the same URL. Contains is
        /// case-sensitive and matches "https" anywhere in the string.
        /// </summary>
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding bind = new BasicHttpBinding();


            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
            {
                // ServicePointManager.SecurityProtocol is process-wide, so this limits every later
                // ServicePointManager-governed connection in the process to TLS 1.2, not only this
                // proxy.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                bind.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport;
                // Transport mode needs an https address, and the Certificate credential type makes
                // the channel present ClientCredentials.ClientCertificate in the handshake, which
                // is why the certificate is set under the same condition below.
                bind.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Certificate;
            }

            EndpointAddress end = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);
            NFSe_Services_Publica_1_0.ServicesClient proxyServices = new NFSe_Services_Publica_1_0.ServicesClient(bind, end);

            //Adiciona certificado no ENVIO
            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
                proxyServices.ClientCredentials.ClientCertificate.Certificate = _certificado;

            // InnerXml of an XmlDocument is the markup of all its top-level nodes, including the
            // XML declaration when present.
            string xmlRetorno = proxyServices.RecepcionarLoteRps(xmlDoc.InnerXml);

            // Close runs only after a successful call; an exception from the service call leaves
            // the method before reaching it.
            proxyServices.Close();

            return xmlRetorno;
        }
        #endregion ...........................................................................

        #region ConsultarSituacaoLoteRpsEnvio ............................................................        

        /// <summary>
        /// Posts to URLConsultarSituacaoLoteRPS while the security mode still follows
        /// URLRecepcionarLoteRPS.
        /// </summary>
        internal string ConsultarSituacaoLoteRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding bind = new BasicHttpBinding();
            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
            {
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                bind.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport;
                bind.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Certificate;
            }

            EndpointAddress end = new EndpointAddress(_servicoNFSe.URLConsultarSituacaoLoteRPS);
            NFSe_Services_Publica_1_0.ServicesClient proxyServices = new NFSe_Services_Publica_1_0.ServicesClient(bind, end);
            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
                //Adiciona certificado no ENVIO
                proxyServices.ClientCredentials.ClientCertificate.Certificate = _certificado;
            string xmlRetorno = proxyServices.ConsultarSituacaoLoteRps(xmlDoc.InnerXml);
            proxyServices.Close();

            return xmlRetorno;
        }
        #endregion ...........................................................................

        #region ConsultarNFSeRpsEnvio ............................................................       

        /// <summary>
        /// Posts to URLConsultarNfsePorRPS; the reply is parsed by
        /// ConsultasNFSe.ProcessaRetorno_NFSePorRPS.
        /// </summary>
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding bind = new BasicHttpBinding();

            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
            {

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                bind.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport;
                bind.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Certificate;
            }

            EndpointAddress end = new EndpointAddress(_servicoNFSe.URLConsultarNfsePorRPS);
            NFSe_Services_Publica_1_0.ServicesClient proxyServices = new NFSe_Services_Publica_1_0.ServicesClient(bind, end);
            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
                //Adiciona certificado no ENVIO
                proxyServices.ClientCredentials.ClientCertificate.Certificate = _certificado;
            string xmlRetorno = proxyServices.ConsultarNfsePorRps(xmlDoc.InnerXml);
            proxyServices.Close();

            return xmlRetorno;
        }
        #endregion ...........................................................................

        #region ConsultarLoteRPSEnvio ............................................................        
        /// <summary>
        /// Posts to URLConsultarLoteRPS; the reply goes to the same parser as the lot-status query.
        /// </summary>
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding bind = new BasicHttpBinding();

            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
            {
                

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                bind.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport;
                bind.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Certificate;
            }

            EndpointAddress end = new EndpointAddress(_servicoNFSe.URLConsultarLoteRPS);
            NFSe_Services_Publica_1_0.ServicesClient proxyServices = new NFSe_Services_Publica_1_0.ServicesClient(bind, end);
           
            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
                //Adiciona certificado no ENVIO
                proxyServices.ClientCredentials.ClientCertificate.Certificate = _certificado;
            string xmlRetorno = proxyServices.ConsultarLoteRps(xmlDoc.InnerXml);
            proxyServices.Close();

            return xmlRetorno;
        }
        #endregion ...........................................................................

        #region Cancelar .....................................................................
        /// <summary>
        /// Sends a cancellation document to URLCancelarNfse and returns the reply unparsed for the
        /// caller to interpret.
        /// </summary>
        internal string Cancelar(XmlDocument xmlDoc)
        {
            BasicHttpBinding bind = new BasicHttpBinding();

            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
            {

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                bind.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport;
                bind.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Certificate;
            }

            EndpointAddress end = new EndpointAddress(_servicoNFSe.URLCancelarNfse);
            NFSe_Services_Publica_1_0.ServicesClient proxyServices = new NFSe_Services_Publica_1_0.ServicesClient(bind, end);
            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))

                //Adiciona certificado no ENVIO
                proxyServices.ClientCredentials.ClientCertificate.Certificate = _certificado;
            string xmlRetorno = proxyServices.CancelarNfse(xmlDoc.InnerXml);
            proxyServices.Close();

            return xmlRetorno;
        }
        #endregion ...........................................................................
    }
}
