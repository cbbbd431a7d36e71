/*
 * Sends NFS-e request XML to the web service and returns the reply XML as a string. Each call
 * builds a fresh INfseservice proxy, points it at an endpoint URL from the SIS_ServicoNFSe
 * configuration and attaches the client certificate given to the constructor. It then wraps the
 * fixed version 2.02 header and the document's InnerXml in an input message. The methods differ
 * only in the configured URL and the proxy operation they call.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.NFSe_Services_Asten_2_02;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Xml;

namespace Jalritor.NFS_e.Asten_2_02
{
    internal class Transmissao
    {
        /// <summary>
        /// The certificate and configuration are fixed at construction and reused by every call on
        /// this instance.
        /// </summary>
        X509Certificate2 _certificado;
        SIS_ServicoNFSe _servicoNFSe;
        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }
        /// <summary>
        /// Returns a constant header, so every message declares data version 2.02 whatever the
        /// request.
        /// </summary>
        string Cabecalho()
        {
            string cabec = string.Empty;

            cabec += @"<cabecalho xmlns=""http://www.abrasf.org.br/nfse.xsd"" xmlns:dsig=""http://www.w3.org/2000/09/xmldsig#"" versao=""2.02"">";
            cabec += @"    <versaoDados>2.02</versaoDados>";
            cabec += @"</cabecalho>";

            return cabec;
        }
        /// <summary>
        /// Sends a lot through the synchronous reception operation, so the reply already carries
        /// the processing result.
        /// </summary>
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            // Força o serviço utilizar o protocolo TLS 1.2
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            input _msg = new input();
            _msg.nfseCabecMsg = Cabecalho();
            // InnerXml drops the XML declaration, so only the request element travels in
            // nfseDadosMsg.
            _msg.nfseDadosMsg = xmlDoc.InnerXml;

            INfseservice _servico = new INfseservice();
            _servico.Url = _servicoNFSe.URLRecepcionarLoteRPS;
            // Each call makes a new proxy, so the certificate is added exactly once per request.
            _servico.ClientCertificates.Add(_certificado);

            output _retorno = new output();
            // The proxy's output object replaces the one created on the line above; only its
            // outputXML string is returned.
            _retorno = _servico.RecepcionarLoteRpsSincrono(_msg);

            return _retorno.outputXML;
        }
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {
            // Força o serviço utilizar o protocolo TLS 1.2
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            input _msg = new input();
            _msg.nfseCabecMsg = Cabecalho();
            _msg.nfseDadosMsg = xmlDoc.InnerXml;

            INfseservice _servico = new INfseservice();
            _servico.Url = _servicoNFSe.URLConsultarSituacaoLoteRPS;
            _servico.ClientCertificates.Add(_certificado);

            output _retorno = new output();
            _retorno = _servico.ConsultarLoteRps(_msg);

            return _retorno.outputXML;
        }
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            // Força o serviço utilizar o protocolo TLS 1.2
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            input _msg = new input();
            _msg.nfseCabecMsg = Cabecalho();
            _msg.nfseDadosMsg = xmlDoc.InnerXml;

            INfseservice _servico = new INfseservice();

            _servico.Url = _servicoNFSe.URLConsultarNfsePorRPS;            
            _servico.ClientCertificates.Add(_certificado);

            output _retorno = new output();
            _retorno = _servico.ConsultarNfsePorRps(_msg);

            return _retorno.outputXML;
        }
        /// <summary>
        /// Sends a cancellation request through the CancelarNfse operation and returns the raw
        /// reply for the caller to parse.
        /// </summary>
        internal string Cancelar(XmlDocument xmlDoc)
        {
            // Força o serviço utilizar o protocolo TLS 1.2
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            input _msg = new input();
            _msg.nfseCabecMsg = Cabecalho();
            _msg.nfseDadosMsg = xmlDoc.InnerXml;

            INfseservice _servico = new INfseservice();

            _servico.Url = _servicoNFSe.URLConsultarNfsePorRPS;            
            _servico.ClientCertificates.Add(_certificado);

            output _retorno = new output();
            _retorno = _servico.CancelarNfse(_msg); // Cancela NFSe Municipal

            return _retorno.outputXML;
        }
    }
}
