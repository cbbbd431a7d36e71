/*
 * Sends already-built request documents to the municipal SOAP services, with one method per
 * operation: lot submission, lot status, invoice by RPS, lot query and cancellation. Each method
 * starts with the SOAP 1.1 endpoint configuration name. It switches to the 1.2 one when the
 * configured URL contains "https", and in that case also sets TLS 1.2. It then appends the
 * operation path to the base URL, attaches the certificate given at construction, and sends the
 * document's InnerXml as a string. The raw reply is returned after the client is closed.
 */
using Jalritor.NFS_e.NFSe_Services_Thema_1_0_Consulta;
using Jalritor.NFS_e.NFSe_Services_Thema_1_0_Remessa;
using System;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using System.Net;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.NFSe_Services_Thema_1_0_Cancelamento;
using System.Net.Http;

namespace Jalritor.NFS_e.Thema_1_0
{
    /// <summary>
    /// Each instance holds one certificate and one service configuration, and ConsultasNFSe creates
    /// a new one for every query.
    /// </summary>
    internal class Transmissao
    {
        X509Certificate2 _certificado;
        SIS_ServicoNFSe _servicoNFSe;
        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            string nomeService = "NFSEremessaHttpSoap11Endpoint";
            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
            {
                // This assignment replaces the process-wide protocol setting rather than adding to
                // it, so it affects every later connection in the process.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                nomeService = "NFSEremessaHttpSoap12Endpoint";
            }

            // The endpoint name must match a client endpoint configuration; the address is the
            // configured URL plus the operation path, e.g. base + "/recepcionarLoteRps".
            NFSEremessaPortTypeClient p = new NFSEremessaPortTypeClient(nomeService, _servicoNFSe.URLRecepcionarLoteRPS + "/recepcionarLoteRps");
            p.ClientCredentials.ClientCertificate.Certificate = _certificado;
            // Submission uses the recepcionarLoteRpsLimitado operation and returns the service's
            // reply XML as text.
            string retorno = p.recepcionarLoteRpsLimitado(xmlDoc.InnerXml);
            p.Close();

            return retorno;
        }

        internal string ConsultarSituacaoLoteRpsEnvio(XmlDocument xmlDoc)
        {
            string nomeService = "NFSEconsultaHttpSoap11Endpoint";
            if (_servicoNFSe.URLConsultarSituacaoLoteRPS.Contains("https"))
            {
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                nomeService = "NFSEconsultaHttpSoap12Endpoint";
            }

            // The lot status query uses the consultation service with the
            // "/consultarSituacaoLoteRps" path.
            NFSEconsultaPortTypeClient p = new NFSEconsultaPortTypeClient(nomeService, _servicoNFSe.URLConsultarSituacaoLoteRPS + "/consultarSituacaoLoteRps");
            p.ClientCredentials.ClientCertificate.Certificate = _certificado;
            string retorno = p.consultarSituacaoLoteRps(xmlDoc.InnerXml);
            p.Close();

            return retorno;
        }

        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            string nomeService = "NFSEconsultaHttpSoap11Endpoint";
            if (_servicoNFSe.URLConsultarNfsePorRPS.Contains("https"))
            {
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                nomeService = "NFSEconsultaHttpSoap12Endpoint";
            }

            // The by-RPS query has its own configured URL, URLConsultarNfsePorRPS, with the
            // "/consultarNfsePorRps" path.
            NFSEconsultaPortTypeClient p = new NFSEconsultaPortTypeClient(nomeService, _servicoNFSe.URLConsultarNfsePorRPS + "/consultarNfsePorRps");
            p.ClientCredentials.ClientCertificate.Certificate = _certificado;
            string retorno = p.consultarNfsePorRps(xmlDoc.InnerXml);
            p.Close();

            return retorno;
        }

        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {
            string nomeService = "NFSEconsultaHttpSoap11Endpoint";
            if (_servicoNFSe.URLConsultarLoteRPS.Contains("https"))
            {
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                nomeService = "NFSEconsultaHttpSoap12Endpoint";
            }

            // The lot query uses URLConsultarLoteRPS with the "/consultarLoteRps" path.
            NFSEconsultaPortTypeClient p = new NFSEconsultaPortTypeClient(nomeService, _servicoNFSe.URLConsultarLoteRPS + "/consultarLoteRps");
            p.ClientCredentials.ClientCertificate.Certificate = _certificado;
            string retorno = p.consultarLoteRps(xmlDoc.InnerXml);
            p.Close();

            return retorno;
        }

        /// <summary>
        /// Cancellation uses its own service client and endpoint names but follows the same https
        /// and TLS rule.
        /// </summary>
        internal string Cancelar(XmlDocument xmlDoc)
        {
            string nomeService = "NFSEcancelamentoHttpSoap11Endpoint";
            if (_servicoNFSe.URLCancelarNfse.Contains("https"))
            {
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                nomeService = "NFSEcancelamentoHttpSoap12Endpoint";
            }

            NFSEcancelamentoPortTypeClient p = new NFSEcancelamentoPortTypeClient(nomeService, _servicoNFSe.URLCancelarNfse + "/cancelarNfse");
            p.ClientCredentials.ClientCertificate.Certificate = _certificado;
            string retorno = p.cancelarNfse(xmlDoc.InnerXml);
            p.Close();

            return retorno;
        }
    }
}
