/*
 * Sends an already-built request document to the web service through the generated NfseWSClient,
 * one method per operation. Each call builds a BasicHttpBinding and an endpoint from the matching
 * URL on the service record, wraps the fixed header and the document's InnerXml in that
 * operation's message, closes the client and returns the reply string.
 */
using System.Xml;
using System.Xml.Serialization;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Security.Cryptography.Xml;
using Evvavex.Cryptography;
using Jalritor.NFS_e.Entidade;
using System.ServiceModel;
using Jalritor.NFS_e.NFSe_Services_Betha_2_02;

namespace Jalritor.NFS_e.Betha_2_02
{
    class Transmissao
    {
        X509Certificate2 _certificado;
        SIS_ServicoNFSe _servicoNFSe;

        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// Every operation sends this same header; the version 2.02 appears both as an attribute
        /// and as versaoDados.
        /// </summary>
        private string Cabecalho()
        {
            string nfseCabecMsg = string.Empty;
            nfseCabecMsg = @"<cabecalho xmlns=""http://www.betha.com.br/e-nota-contribuinte-ws"" versao=""2.02"">";
            nfseCabecMsg += "    <versaoDados>2.02</versaoDados>";
            nfseCabecMsg += "</cabecalho>";
            return nfseCabecMsg;
        }

        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            // The binding keeps its default settings, including the 65,536-byte limit on received
            // messages, so a larger reply fails with an exception.
            BasicHttpBinding binding = new BasicHttpBinding();
            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);
            NfseWSClient nfseWS = new NfseWSClient(binding, endpoint);
            RecepcionarLoteRps recepcionarLoteRps = new RecepcionarLoteRps();
            recepcionarLoteRps.nfseCabecMsg = Cabecalho();
            recepcionarLoteRps.nfseDadosMsg = xmlDoc.InnerXml;
            RecepcionarLoteRpsResponse retorno = nfseWS.RecepcionarLoteRps(recepcionarLoteRps);
            // The client is closed only after a reply arrives; an exception from the call goes
            // straight to the caller.
            nfseWS.Close();
            return retorno.@return;
        }

        /// <summary>
        /// Batch query by protocol, sent to URLConsultarLoteRPS.
        /// </summary>
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding binding = new BasicHttpBinding();
            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLConsultarLoteRPS);
            NfseWSClient nfseWS = new NfseWSClient(binding, endpoint);
            ConsultarLoteRps consultarLoteRps = new ConsultarLoteRps();
            consultarLoteRps.nfseCabecMsg = Cabecalho();
            consultarLoteRps.nfseDadosMsg = xmlDoc.InnerXml;
            ConsultarLoteRpsResponse retorno = nfseWS.ConsultarLoteRps(consultarLoteRps);
            nfseWS.Close();
            return retorno.@return;
        }

        /// <summary>
        /// Invoice query by RPS, sent to URLConsultarNfsePorRPS.
        /// </summary>
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding binding = new BasicHttpBinding();
            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLConsultarNfsePorRPS);
            NfseWSClient nfseWS = new NfseWSClient(binding, endpoint);
            ConsultarNfsePorRps consultarNfsePorRps = new ConsultarNfsePorRps();
            consultarNfsePorRps.nfseCabecMsg = Cabecalho();
            consultarNfsePorRps.nfseDadosMsg = xmlDoc.InnerXml;
            ConsultarNfsePorRpsResponse retorno = nfseWS.ConsultarNfsePorRps(consultarNfsePorRps);
            nfseWS.Close();
            return retorno.@return;
        }

        /// <summary>
        /// Cancellation request, sent to URLCancelarNfse with the same header.
        /// </summary>
        internal string Cancelar(XmlDocument xmlDoc)
        {
            BasicHttpBinding binding = new BasicHttpBinding();
            EndpointAddress endpoint = new EndpointAddress(_servicoNFSe.URLCancelarNfse);
            NfseWSClient nfseWS = new NfseWSClient(binding, endpoint);
            CancelarNfse cancelarNfse = new CancelarNfse();
            cancelarNfse.nfseCabecMsg = Cabecalho();
            cancelarNfse.nfseDadosMsg = xmlDoc.InnerXml;
            CancelarNfseResponse retorno = nfseWS.CancelarNfse(cancelarNfse);
            nfseWS.Close();
            return retorno.@return;
        }
    }
}
