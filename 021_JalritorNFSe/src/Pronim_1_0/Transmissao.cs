/*
 * Sends prepared NFSe XML documents to the Pronim SOAP services through WCF clients and returns
 * the service's response string. Each method builds a BasicHttpBinding and points it at the
 * operation's own URL from SIS_ServicoNFSe. When the lot reception URL contains https, it switches
 * the binding to transport security with client-certificate authentication. It then sends a
 * Cabecalho header with the document's InnerXml. Generation and cancellation use NFSEGeracaoClient
 * and always send the header. The three queries use NFSEConsultasClient and drop the header when
 * GerarCabecalho is false.
 */
using System;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.NFSe_Services_Pronim_1_0;

namespace Jalritor.NFS_e.Pronim_1_0
{
    /// <summary>
    /// Holds the certificate and service configuration given at construction; each call creates and
    /// closes its own client.
    /// </summary>
    class Transmissao
    {
        private X509Certificate2 _certificado;
        private SIS_ServicoNFSe _servicoNFSe;

        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// Every header carries version "1.0"; a new one is built per call because it is passed by
        /// ref and may be replaced.
        /// </summary>
        private static Cabecalho Cabecalho()
        {
            Cabecalho cabec = new Cabecalho();
            cabec.versao = "1.0";
            return cabec;
        }

        /// <summary>
        /// RecepcionarLoteRpsEnvio = Solicitar a geração assíncrona da NFSe.
        /// </summary>
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            BasicHttpBinding parametrosBinding = new BasicHttpBinding();

            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
            {
                // ServicePointManager.SecurityProtocol is process-wide, so this affects every
                // later HTTPS connection in the process.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;          // Forçar TLS
                parametrosBinding.Security.Mode = BasicHttpSecurityMode.Transport;            // Faz o WebService utilizar o certificado digital
                parametrosBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;   // Define o tipo de autenticação como Certificate
            }
            EndpointAddress enderecoWebService = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);

            Cabecalho cabec = Cabecalho();

            NFSEGeracaoClient WSGeracao = new NFSEGeracaoClient(parametrosBinding, enderecoWebService);

            // The certificate is attached only under the same https condition that enabled
            // certificate authentication on the binding.
            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
                WSGeracao.ClientCredentials.ClientCertificate.Certificate = _certificado;

            // Any header returned through ref replaces cabec but is not used; only the response
            // string is returned.
            string retorno = WSGeracao.RecepcionarLoteRps(ref cabec, xmlDoc.InnerXml);
            // If the call throws, Close is not reached and the exception reaches the caller.
            WSGeracao.Close();
            return retorno;
        }

        /// <summary>
        /// Queries a lot's situation at URLConsultarSituacaoLoteRPS.
        /// </summary>
        internal string ConsultarSituacaoLoteRpsEnvio(XmlDocument xmlDoc, Int32 CodMunicipioIBGE)
        {
            BasicHttpBinding parametrosBinding = new BasicHttpBinding();

            // The https decision is based on URLRecepcionarLoteRPS, not on the consultation URL
            // used as the endpoint.
            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
            {
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;          // Forçar TLS
                parametrosBinding.Security.Mode = BasicHttpSecurityMode.Transport;            // Faz o WebService utilizar o certificado digital
                parametrosBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;   // Define o tipo de autenticação como Certificate
            }
            EndpointAddress enderecoWebService = new EndpointAddress(_servicoNFSe.URLConsultarSituacaoLoteRPS);

            Cabecalho cabec = Cabecalho();
            // With GerarCabecalho false, a null header is passed to the service.
            if (!_servicoNFSe.GerarCabecalho)
            {
                cabec = null;
            }


            NFSEConsultasClient WSConsulta = new NFSEConsultasClient(parametrosBinding, enderecoWebService);

            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
                WSConsulta.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string retorno = WSConsulta.ConsultarSituacaoLoteRps(ref cabec, xmlDoc.InnerXml);
            WSConsulta.Close();
            return retorno;
        }

        /// <summary>
        /// Queries a note by RPS at URLConsultarNfsePorRPS, with the same security and header rules
        /// as the situation query.
        /// </summary>
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc, Int32 CodMunicipioIBGE)
        {
            BasicHttpBinding parametrosBinding = new BasicHttpBinding();

            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
            {
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;          // Forçar TLS
                parametrosBinding.Security.Mode = BasicHttpSecurityMode.Transport;            // Faz o WebService utilizar o certificado digital
                parametrosBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;   // Define o tipo de autenticação como Certificate
            }
            EndpointAddress enderecoWebService = new EndpointAddress(_servicoNFSe.URLConsultarNfsePorRPS);

            Cabecalho cabec = Cabecalho();
            if (!_servicoNFSe.GerarCabecalho)
            {
                cabec = null;
            }


            NFSEConsultasClient WSConsulta = new NFSEConsultasClient(parametrosBinding, enderecoWebService);

            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
                WSConsulta.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string retorno = WSConsulta.ConsultarNfsePorRps(ref cabec, xmlDoc.InnerXml);
            WSConsulta.Close();
            return retorno;
        }

        /// <summary>
        /// Queries a whole RPS lot at URLConsultarLoteRPS, with the same security and header rules
        /// as the other queries.
        /// </summary>
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc, Int32 CodMunicipioIBGE)
        {
            BasicHttpBinding parametrosBinding = new BasicHttpBinding();

            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
            {
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;          // Forçar TLS
                parametrosBinding.Security.Mode = BasicHttpSecurityMode.Transport;            // Faz o WebService utilizar o certificado digital
                parametrosBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;   // Define o tipo de autenticação como Certificate
            }
            EndpointAddress enderecoWebService = new EndpointAddress(_servicoNFSe.URLConsultarLoteRPS);

            Cabecalho cabec = Cabecalho();
            if (!_servicoNFSe.GerarCabecalho)
            {
                cabec = null;
            }


            NFSEConsultasClient WSConsulta = new NFSEConsultasClient(parametrosBinding, enderecoWebService);

            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
                WSConsulta.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string retorno = WSConsulta.ConsultarLoteRps(ref cabec, xmlDoc.InnerXml);
            WSConsulta.Close();
            return retorno;
        }

        /// <summary>
        /// Cancelar = Solicitar o cancelamento assíncrono da NFSe.
        /// </summary>
        internal string Cancelar(XmlDocument xmlDoc)
        {
            BasicHttpBinding parametrosBinding = new BasicHttpBinding();

            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
            {
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;          // Forçar TLS
                parametrosBinding.Security.Mode = BasicHttpSecurityMode.Transport;            // Faz o WebService utilizar o certificado digital
                parametrosBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;   // Define o tipo de autenticação como Certificate
            }
            // Cancellation goes to URLCancelarNfse but, like lot reception, uses the generation
            // client.
            EndpointAddress enderecoWebService = new EndpointAddress(_servicoNFSe.URLCancelarNfse);

            // Unlike the queries, cancellation ignores GerarCabecalho and always sends the header.
            Cabecalho cabec = Cabecalho();

            NFSEGeracaoClient WSGeracao = new NFSEGeracaoClient(parametrosBinding, enderecoWebService);

            if (_servicoNFSe.URLRecepcionarLoteRPS.Contains("https"))
                WSGeracao.ClientCredentials.ClientCertificate.Certificate = _certificado;

            string retorno = WSGeracao.CancelarNfse(ref cabec, xmlDoc.InnerXml);
            WSGeracao.Close();
            return retorno;
        }

    }
}
