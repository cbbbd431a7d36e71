/*
 * Each method builds a new WCF binding and client for one URL from the service settings, sends the
 * XML document's InnerXml as a string with a 2.03 header, and returns the service's reply string
 * without parsing it. Transport security with the stored client certificate is switched on only
 * when that URL contains "https". In that case TLS 1.2 is also set on ServicePointManager, which
 * is a process-wide setting. The certificate and service settings are fixed at construction and
 * shared by all four calls, and nothing here signs or checks the XML.
 */
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.NFSe_Services_Pronim_2_03;

namespace Jalritor.NFS_e.Pronim_2_03
{
    /// <summary>
    /// Sends the signed batch to the Pronim 2.03 service, as the 1.0 version does: one binding and
    /// client per call, closed after the call returns, with the layout version in the header.
    /// </summary>
    class Transmissao
    {
        /// <summary>
        /// The client certificate is attached to each client whose URL contains "https"; with an
        /// http URL it is never used.
        /// </summary>
        private X509Certificate2 _certificado;
        /// <summary>
        /// Supplies the four endpoint URLs. Each method reads exactly one of them, both for the
        /// https test and for the endpoint address.
        /// </summary>
        private SIS_ServicoNFSe _servicoNFSe;

        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// RecepcionarLoteRpsEnvio = Solicitar a geração assíncrona da NFSe.
        /// </summary>
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            // A new binding per call keeps one endpoint's security mode from carrying over to
            // another, for example an https send followed by an http query.
            BasicHttpBinding parametrosBinding = new BasicHttpBinding();
            var https = _servicoNFSe.URLRecepcionarLoteRPS.Contains("https");
            if (https)
            {
                // SecurityProtocol is a static ServicePointManager setting, so this assignment
                // replaces the protocol list for the whole process, not just this client. It stays
                // in effect after the call.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                parametrosBinding.Security.Mode = BasicHttpSecurityMode.Transport;
                // The Certificate credential type makes the TLS handshake present the certificate
                // attached below, so these two lines and the assignment after the client is
                // created work together.
                parametrosBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            }
            EndpointAddress enderecoWebService = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);

            // The header travels by ref and the service may send back a changed copy, but only the
            // string reply is returned to the caller.
            Cabecalho cabec = new Cabecalho { versao = "2.03" };

            NFSEGeracaoClient WSGeracao = new NFSEGeracaoClient(parametrosBinding, enderecoWebService);
            if (https)
                WSGeracao.ClientCredentials.ClientCertificate.Certificate = _certificado;

            // InnerXml passes the document's markup as one string argument, including any
            // signature already in it.
            string retorno = WSGeracao.RecepcionarLoteRps(ref cabec, xmlDoc.InnerXml);
            WSGeracao.Close();
            return retorno;
        }

        /// <summary>
        /// ConsultarLoteRps, at the batch query URL, with the same header and security rules.
        /// </summary>
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding parametrosBinding = new BasicHttpBinding();
            var https = _servicoNFSe.URLConsultarLoteRPS.Contains("https");
            if (https)
            {
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                parametrosBinding.Security.Mode = BasicHttpSecurityMode.Transport;
                parametrosBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            }
            EndpointAddress enderecoWebService = new EndpointAddress(_servicoNFSe.URLConsultarLoteRPS);

            Cabecalho cabec = new Cabecalho { versao = "2.03" };

            // Queries go through the consultation client, a different service contract from the
            // generation client used for sending.
            NFSEConsultasClient WSGeracao = new NFSEConsultasClient(parametrosBinding, enderecoWebService);
            if (https)
                WSGeracao.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string retorno = WSGeracao.ConsultarLoteRps(ref cabec, xmlDoc.InnerXml);
            WSGeracao.Close();
            return retorno;
        }

        /// <summary>
        /// ConsultarNfsePorRps, at the by-RPS query URL, with the same header and security rules.
        /// </summary>
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding parametrosBinding = new BasicHttpBinding();
            var https = _servicoNFSe.URLConsultarNfsePorRPS.Contains("https");
            if (https)
            {
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                parametrosBinding.Security.Mode = BasicHttpSecurityMode.Transport;
                parametrosBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            }
            EndpointAddress enderecoWebService = new EndpointAddress(_servicoNFSe.URLConsultarNfsePorRPS);

            Cabecalho cabec = new Cabecalho { versao = "2.03" };

            NFSEConsultasClient WSGeracao = new NFSEConsultasClient(parametrosBinding, enderecoWebService);
            if (https)
                WSGeracao.ClientCredentials.ClientCertificate.Certificate = _certificado;

            // This uses the same consultation client as the batch query, but a different operation
            // and URL.
            string retorno = WSGeracao.ConsultarNfsePorRps(ref cabec, xmlDoc.InnerXml);
            WSGeracao.Close();
            return retorno;
        }

        /// <summary>
        /// CancelarNfse, at the cancellation URL, with the same header and security rules.
        /// </summary>
        internal string Cancelar(XmlDocument xmlDoc)
        {
            BasicHttpBinding parametrosBinding = new BasicHttpBinding();
            var https = _servicoNFSe.URLCancelarNfse.Contains("https");
            if (https)
            {
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                parametrosBinding.Security.Mode = BasicHttpSecurityMode.Transport;
                parametrosBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;
            }
            EndpointAddress enderecoWebService = new EndpointAddress(_servicoNFSe.URLCancelarNfse);

            Cabecalho cabec = new Cabecalho { versao = "2.03" };

            // Cancellation uses the generation client, not the consultation one, with its own
            // cancellation URL.
            NFSEGeracaoClient WSGeracao = new NFSEGeracaoClient(parametrosBinding, enderecoWebService);
            if (https)
                WSGeracao.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string retorno = WSGeracao.CancelarNfse(ref cabec, xmlDoc.InnerXml);
            WSGeracao.Close();
            return retorno;
        }
    }
}
