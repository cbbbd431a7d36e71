/*
 * Sends ABRASF 2.04 requests to a municipal SOAP web service and returns the response XML
 * unwrapped to a string. Each operation method builds a transport-secured binding that
 * authenticates with the client certificate, points it at that operation's URL from the service
 * entity, and wraps the caller's document with the fixed header into an input request. It then
 * calls the matching client operation, closes the client and hands the returned node array to
 * RemoveEnvelope. The certificate and service entity given to the constructor are shared by every
 * call on the instance.
 */
using System;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Description;
using System.Xml;
using System.Xml.Serialization;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.NFSe_Services_EL_2_04;

namespace Jalritor.NFS_e.EL_2_04
{
    /// <summary>
    /// Classe referente a Transmissao dos dos XMLs aos webservice.
    /// </summary>
    internal class Transmissao
    {
        /// <summary>
        /// Client certificate attached to every request; it authenticates the TLS connection, not
        /// the XML content.
        /// </summary>
        private X509Certificate2 _certificado;
        /// <summary>
        /// Holds the per-operation endpoint URLs; each method reads exactly one of them.
        /// </summary>
        private SIS_ServicoNFSe _servicoNFSe;

        /// <summary>
        /// Construtor default
        /// </summary>
        /// <param name="servicoNFSe">Entidade de serviço de NFSe, contém os links dos serviços de NFSe, as URLs do webservice.</param>
        /// <param name="certificado">Certificado Digital A1.</param>
        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// Método responsável por gerar o cabecalho da nota nota.
        /// </summary>
        /// <returns></returns>
        private string GeraCabecalho()
        {
            // Builds the nfseCabecMsg header as plain text, declaring data version 2.04 in the
            // ABRASF namespace; the spaces before versaoDados are part of the sent string.
            string cabecMsg = string.Empty;
            cabecMsg += @"<cabecalho xmlns=""http://www.abrasf.org.br/nfse.xsd"">";
            cabecMsg += @"      <versaoDados>2.04</versaoDados>";
            cabecMsg += @"</cabecalho>";
            return cabecMsg;
        }

        /// <summary>
        /// Turns the node array returned by the generated client into the service's response XML
        /// string. If an outputXML element is present, its text holds the real response as escaped
        /// XML, and that text replaces the document.
        /// </summary>
        private static string RemoveEnvelope(XmlNode[] xmlNode)
        {
            XmlDocument xmlDoc = new XmlDocument();
            foreach (XmlNode node in xmlNode)
            {
                // Only nodes whose inner XML contains the substring "xml" are kept, so a node
                // without it is ignored.
                if (node.InnerXml.Contains("xml"))
                {
                    xmlDoc.AppendChild(xmlDoc.ImportNode(node, true));
                    if (xmlDoc.GetElementsByTagName("outputXML").Count > 0)
                    {
                        try
                        {
                            // Loading replaces the imported wrapper, so the returned string is the
                            // inner response, for example a ConsultarLoteRpsResposta document,
                            // rather than the wrapper.
                            xmlDoc.LoadXml(xmlDoc.GetElementsByTagName("outputXML")[0].InnerText);
                        }
                        catch (Exception)
                        {
                            // When outputXML holds text that is not XML, such as a plain error
                            // message, that text becomes the exception message for the caller.
                            throw new NFSeCustomException(xmlDoc.GetElementsByTagName("outputXML")[0].InnerText);
                        }

                    }
                }
            }

            // If no node matched, the document has no children and an empty string is returned.
            return xmlDoc.InnerXml;
        }

        /// <summary>
        /// Método referente a enviar o lote de RPS
        /// </summary>
        /// <param name="xmlDoc">Documento XML</param>
        /// <param name="nfse">Entidade de nota fiscal do serviço eletrônico</param>
        /// <returns></returns>
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc, CAD_NFSe nfse)
        {
            // Transport mode means HTTPS, and the Certificate credential type makes the binding
            // present _certificado during the TLS handshake.
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            basicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            // ServicePointManager.SecurityProtocol is process-wide, so this assignment limits
            // every later connection in the process to TLS 1.2 alone, not just this client.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            // The @ is only the verbatim identifier prefix and has no effect on the value.
            EndpointAddress endpointAddress = new EndpointAddress(@_servicoNFSe.URLRecepcionarLoteRPS);

            NFSe_Services_EL_2_04.nfseClient requester = new nfseClient(basicHttpBinding, endpointAddress);
            requester.ClientCredentials.ClientCertificate.Certificate = _certificado;

            GerarNfse gerarNfse = new GerarNfse();
            input request = new input();
            request.nfseCabecMsg = GeraCabecalho();
            // The payload goes as a string; ConsultasNFSe removes the XML declaration before
            // calling, so only the root element is sent.
            request.nfseDadosMsg = xmlDoc.InnerXml;

            gerarNfse.GerarNfseRequest = request;

            object gerarNfseResult = requester.GerarNfse(gerarNfse);
            requester.Close();
            // The client returns object; the cast assumes a node array and throws
            // InvalidCastException for any other type.
            return RemoveEnvelope((XmlNode[])gerarNfseResult);
        }

        /// <summary>
        /// Método referente a enviar a consulta de lote de RPS
        /// </summary>
        /// <param name="xmlDoc"></param>
        /// <returns></returns>
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {
            // Same call sequence as EnviarLoteRpsEnvio, but against the lot-query URL. The result
            // feeds ProcessaRetorno_SituacaoLote.
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            basicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            EndpointAddress endpointAddress = new EndpointAddress(@_servicoNFSe.URLConsultarLoteRPS);

            NFSe_Services_EL_2_04.nfseClient requester = new nfseClient(basicHttpBinding, endpointAddress);
            requester.ClientCredentials.ClientCertificate.Certificate = _certificado;

            ConsultarLoteRps consultarLoteRps = new ConsultarLoteRps();
            input request = new input();
            request.nfseCabecMsg = GeraCabecalho();
            request.nfseDadosMsg = xmlDoc.InnerXml;

            consultarLoteRps.ConsultarLoteRpsRequest = request;

            object consultarLoteRpsResult = requester.ConsultarLoteRps(consultarLoteRps);
            requester.Close();
            return RemoveEnvelope((XmlNode[])consultarLoteRpsResult);
        }

        /// <summary>
        /// Método referente a enviar a consulta de NFSe pelo RPS
        /// </summary>
        /// <param name="xmlDoc"></param>
        /// <returns></returns>
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            // Queries the note by its RPS identification. The string returned is parsed by
            // ProcessaRetorno_NFSePorRPS.
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            basicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            EndpointAddress endpointAddress = new EndpointAddress(@_servicoNFSe.URLConsultarNfsePorRPS);

            NFSe_Services_EL_2_04.nfseClient requester = new nfseClient(basicHttpBinding, endpointAddress);
            requester.ClientCredentials.ClientCertificate.Certificate = _certificado;

            ConsultarNfsePorRps consultarNfsePorRps = new ConsultarNfsePorRps();
            input request = new input();
            request.nfseCabecMsg = GeraCabecalho();
            request.nfseDadosMsg = xmlDoc.InnerXml;

            consultarNfsePorRps.ConsultarNfsePorRpsRequest = request;

            object consultarNfsePorRpsResult = requester.ConsultarNfsePorRps(consultarNfsePorRps);
            requester.Close();
            return RemoveEnvelope((XmlNode[])consultarNfsePorRpsResult);
        }

        /// <summary>
        /// Método referente a enviar o cancelamento da nota
        /// </summary>
        /// <param name="xmlDoc"></param>
        /// <returns></returns>
        internal string Cancelar(XmlDocument xmlDoc)
        {
            // Cancellation follows the same request and unwrapping steps, using URLCancelarNfse
            // and the CancelarNfse operation.
            BasicHttpBinding basicHttpBinding = new BasicHttpBinding();
            basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
            basicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            EndpointAddress endpointAddress = new EndpointAddress(@_servicoNFSe.URLCancelarNfse);

            NFSe_Services_EL_2_04.nfseClient requester = new nfseClient(basicHttpBinding, endpointAddress);
            requester.ClientCredentials.ClientCertificate.Certificate = _certificado;

            CancelarNfse cancelarNfse = new CancelarNfse();
            input request = new input();
            request.nfseCabecMsg = GeraCabecalho();
            request.nfseDadosMsg = xmlDoc.InnerXml;

            cancelarNfse.CancelarNfseRequest = request;

            object gerarNfseResult = requester.CancelarNfse(cancelarNfse);
            requester.Close();
            return RemoveEnvelope((XmlNode[])gerarNfseResult);
        }
    }
}
