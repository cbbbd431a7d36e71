/*
 * Wraps an NFS-e request document in a SOAP 1.1 envelope, posts it over HTTPS with a client
 * certificate, and returns the reply XML as a string. Each public operation follows the same path:
 * GeraEnvelope puts the payload inside a CDATA section under an operation element chosen from
 * Metodos, then TransmitirNFSe sends it. Every operation posts to URLRecepcionarLoteRPS, which is
 * also the namespace of the ws prefix. The service settings and the certificate are fixed at
 * construction and shared by all calls.
 */
using Evvavex.Util;
using System;
using System.ComponentModel;
using System.IO;
using System.Net;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;

namespace Jalritor.NFS_e.SigCorp_2_04
{
    internal class Transmissao
    {
        /// <summary>
        /// Client certificate attached to every request for TLS client authentication.
        /// </summary>
        X509Certificate2 _certificado = null;
        /// <summary>
        /// Service settings; URLRecepcionarLoteRPS gives both the endpoint and the envelope
        /// namespace.
        /// </summary>
        Entidade.SIS_ServicoNFSe _servicoNFSe = null;

        internal Transmissao(Entidade.SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado; _servicoNFSe = servicoNFSe;
            // Runs once per instance, before any request it sends, so this setup is already in
            // place when TransmitirNFSe connects.
            UtilNfse.ProtocoloSeguranca.DefineProtocoloSeguranca();
        }

        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            XmlDocument result = new XmlDocument();
            result = xmlDoc;
            // This replaces both the blank document and the input assigned above, so only the
            // envelope is sent.
            result = GeraEnvelope(xmlDoc.InnerXml, Metodos.RecepcionarLoteRps);
            string retorno = string.Empty;
            retorno = this.TransmitirNFSe(result, _certificado, _servicoNFSe.URLRecepcionarLoteRPS);
            return retorno;
        }

        internal string EnviarLoteRpsEnvioSincrono(XmlDocument xmlDoc)
        {
            XmlDocument result = new XmlDocument();
            result = xmlDoc;
            result = GeraEnvelope(xmlDoc.InnerXml, Metodos.RecepcionarLoteRpsSincrono);
            string retorno = string.Empty;
            retorno = this.TransmitirNFSe(result, _certificado, _servicoNFSe.URLRecepcionarLoteRPS);
            return retorno;
        }

        internal string EnviarGerarNfse(XmlDocument xmlDoc)
        {
            XmlDocument result = new XmlDocument();
            result = xmlDoc;
            result = GeraEnvelope(xmlDoc.InnerXml, Metodos.GerarNfse);
            string retorno = string.Empty;
            retorno = this.TransmitirNFSe(result, _certificado, _servicoNFSe.URLRecepcionarLoteRPS);
            return retorno;
        }

        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {
            XmlDocument result = new XmlDocument();
            result = xmlDoc;
            result = GeraEnvelope(xmlDoc.InnerXml, Metodos.ConsultarLoteRps);
            string retorno = string.Empty;
            retorno = this.TransmitirNFSe(result, _certificado, _servicoNFSe.URLRecepcionarLoteRPS);
            return retorno;
        }

        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            XmlDocument result = new XmlDocument();
            result = xmlDoc;
            result = GeraEnvelope(xmlDoc.InnerXml, Metodos.ConsultarNfsePorRps);
            string retorno = string.Empty;
            retorno = this.TransmitirNFSe(result, _certificado, _servicoNFSe.URLRecepcionarLoteRPS);
            return retorno;
        }


        internal string Cancelar(XmlDocument xmlDoc)
        {
            XmlDocument result = new XmlDocument();
            result = xmlDoc;
            result = GeraEnvelope(xmlDoc.InnerXml, Metodos.CancelarNfse);
            string retorno = string.Empty;
            retorno = this.TransmitirNFSe(result, _certificado, _servicoNFSe.URLRecepcionarLoteRPS);
            return retorno;
        }

        private XmlDocument GeraEnvelope(string xml, Metodos metodo)
        {
            string xmlString = string.Empty;
            // Operation element name. For example, CancelarNfse with payload <a/> gives a body of
            // <ws:CancelarNfse><xml><![CDATA[<a/>]]></xml></ws:CancelarNfse>.
            string metodoString = EnumHelper.RetornaDescricaoDoEnumerado(metodo, true);
            string urlRecepcionarLoteRps = _servicoNFSe.URLRecepcionarLoteRPS.ToString();
            xmlString =
                "<soapenv:Envelope xmlns:soapenv=\"http://schemas.xmlsoap.org/soap/envelope/\" xmlns:ws=\"" + urlRecepcionarLoteRps + "\">";
            xmlString += @"<soapenv:Header/>";
            xmlString += @"<soapenv:Body>";
            xmlString += "<ws:" + metodoString + @">";
            xmlString += @"<xml>";
            // CDATA keeps the payload as text, so its markup and namespaces are not parsed into
            // the envelope and reach the server as one string.
            xmlString += @"<![CDATA[";
            xmlString += xml;
            xmlString += @"]]>";
            xmlString += @"</xml>";
            xmlString += "</ws:" + metodoString + @">";
            xmlString += @"</soapenv:Body>";
            xmlString += @"</soapenv:Envelope>";
            XmlDocument retornaXml = new XmlDocument();
            // Parsing checks that the assembled envelope is well-formed; LoadXml throws
            // XmlException if it is not.
            retornaXml.LoadXml(xmlString);
            return retornaXml;

        }

        internal string TransmitirNFSe(XmlDocument xmlSOAPEnvelope, X509Certificate2 certificado, string url)
        {
            // Adds CustomValidation to the process-wide handler list that is consulted for server
            // certificates.
            ServicePointManager.ServerCertificateValidationCallback += new RemoteCertificateValidationCallback(CustomValidation);

            HttpWebRequest HttpWReq = (HttpWebRequest)WebRequest.Create(url);
            HttpWReq.Method = "POST";
            // -1 equals Timeout.Infinite, so the call waits for a reply with no time limit.
            HttpWReq.Timeout = -1;
            HttpWReq.ContentType = "application/soap+xml; charset=utf-8";
            byte[] bytes = Encoding.UTF8.GetBytes(xmlSOAPEnvelope.InnerXml);
            // Length is counted in UTF-8 bytes, not characters, so a 'ç' counts as two.
            HttpWReq.ContentLength = bytes.Length;
            HttpWReq.ClientCertificates.Add(certificado);
            Stream stOut = HttpWReq.GetRequestStream();
            stOut.Write(bytes, 0, bytes.Length);
            stOut.Flush();
            // The request body must be written and the stream closed before GetResponse sends the
            // request.
            stOut.Close();

            // Throws WebException when the server answers with an error status.
            WebResponse result = HttpWReq.GetResponse();
            StreamReader responseStream = new StreamReader(result.GetResponseStream());
            string textoRetorno = responseStream.ReadToEnd();
            result.Close();
            responseStream.Close();

            XmlDocument retornaXml = new XmlDocument();
            // The reply must be well-formed XML or LoadXml throws; OuterXml returns it
            // re-serialized, not as the raw response text.
            retornaXml.LoadXml(textoRetorno);
            return retornaXml.OuterXml;
        }

        private static Boolean CustomValidation(Object sender,
               X509Certificate cert,
               X509Chain chain,
               SslPolicyErrors error)
        {
            // Accepts the server certificate only when TLS reports no name, chain or availability
            // error.
            return error == SslPolicyErrors.None;
        }


        /// <summary>
        /// Operation element names for the envelope; each Description matches its member name.
        /// </summary>
        public enum Metodos
        {

            [Description("RecepcionarLoteRps")]
            RecepcionarLoteRps = 1,
            [Description("RecepcionarLoteRpsSincrono")]
            RecepcionarLoteRpsSincrono = 2,
            [Description("ConsultarNfsePorRps")]
            ConsultarNfsePorRps = 3,
            [Description("ConsultarLoteRps")]
            ConsultarLoteRps = 4,
            [Description("CancelarNfse")]
            CancelarNfse = 5,
            [Description("GerarNfse")]
            GerarNfse = 6
        }
    }
}
