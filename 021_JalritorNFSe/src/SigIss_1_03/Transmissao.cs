/*
 * SOAP client for the SigIss 1.03 service, created per operation by the cancellation and query
 * classes. Each operation opens a request against the URL configured for it in SIS_ServicoNFSe and
 * wraps the payload in its matching request type. It then hands that request and GerarEnvelope to
 * Enviar, which returns the typed response. GerarEnvelope places the serialized payload inside a
 * SOAP 1.1 envelope built as text.
 */
using System;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.SigIss_1_03.Serializacao.Servico_nfse;
using Jalritor.NFS_e.UtilNfse;
using System.Xml;
using Evvavex.Util;
using Evvavex.Serialization.Xml;

namespace Jalritor.NFS_e.SigIss_1_03
{
    sealed class Transmissao : TransmissaoNFSe
    {
        public Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado) : base(servicoNFSe, certificado, null) { }

        /// <summary>
        /// Envia uma NFSe para a prefeitura    
        /// </summary>
        /// <returns>Objeto Soap com retorno da Prefeitura</returns>
        internal GerarNotaResponse GerarNota(tcDescricaoRps tcDescricaoRps)
        {
            // Issuing a note uses the URL configured for lot reception, URLRecepcionarLoteRPS.
            var ws = HttpClientHelper.CriarRequest(_servicoNFSe.URLRecepcionarLoteRPS);
            var gerarNotaRequest = new GerarNotaRequest(tcDescricaoRps);
            return ws.Enviar<GerarNotaResponse, GerarNotaRequest>(gerarNotaRequest, GerarEnvelope);
        }

        /// <summary>
        /// Consulta uma NFSe na prefeitura
        /// </summary>
        /// <returns>Objeto Soap com retorno da Prefeitura</returns>
        internal ConsultarNfseServicoPrestadoResponse ConsultarNfseServicoPrestado(tcConsultarNfseServicoPrestadoEnvio tcConsultarNfseServicoPrestadoEnvio)
        {
            // Queries use URLConsultarNfse and cancellations use URLCancelarNfse. Each call builds
            // its own request object.
            var ws = HttpClientHelper.CriarRequest(_servicoNFSe.URLConsultarNfse);
            var consultarNFSeRequest = new ConsultarNfseServicoPrestadoRequest(tcConsultarNfseServicoPrestadoEnvio);
            return ws.Enviar<ConsultarNfseServicoPrestadoResponse, ConsultarNfseServicoPrestadoRequest>(consultarNFSeRequest, GerarEnvelope);
        }

        /// <summary>
        /// Cancela uma NFSe na prefeitura
        /// </summary>
        /// <returns>Objeto Soap com retorno da Prefeitura</returns>
        internal CancelarNotaResponse CancelarNfse(tcDescricaoCancelaNota tcDescricaoCancelaNota)
        {
            var ws = HttpClientHelper.CriarRequest(_servicoNFSe.URLCancelarNfse);
            var cancelarNotaRequest = new CancelarNotaRequest(tcDescricaoCancelaNota);
            return ws.Enviar<CancelarNotaResponse, CancelarNotaRequest>(cancelarNotaRequest, GerarEnvelope);
        }

        /// <summary>
        /// The envelope is assembled as a string and parsed back into an XmlDocument by
        /// CarregarXmlMemoria. The Header element is left empty.
        /// </summary>
        private XmlDocument GerarEnvelope(XmlDocument xmlEnvio)
        {
            // An XML declaration cannot appear inside the Body, so it is stripped from InnerXml.
            // Only this exact spelling is removed, and a declaration with single quotes or another
            // encoding would remain.
            var strDados = xmlEnvio.InnerXml.Replace("<?xml version=\"1.0\" encoding=\"utf-8\"?>", "");
            StringBuilder strXMLEnvelope = new StringBuilder();
            // Declares soapenv for the SOAP 1.1 envelope namespace and v1 for the service's v1_03
            // namespace.
            strXMLEnvelope.AppendLine("<soapenv:Envelope xmlns:soapenv=\"http://schemas.xmlsoap.org/soap/envelope/\" xmlns:v1=\"http://iss.londrina.pr.gov.br/ws/v1_03\">");
            strXMLEnvelope.AppendLine("\t\t<soapenv:Header/>");
            strXMLEnvelope.AppendLine("\t\t<soapenv:Body>");
            // The tabs and line breaks are only formatting whitespace around the payload.
            strXMLEnvelope.AppendLine("\t\t\t" + strDados);
            strXMLEnvelope.AppendLine("\t\t</soapenv:Body>");
            strXMLEnvelope.AppendLine("</soapenv:Envelope>");
            return XMLHelper.CarregarXmlMemoria(strXMLEnvelope.ToString(), false);
        }
    }
}
