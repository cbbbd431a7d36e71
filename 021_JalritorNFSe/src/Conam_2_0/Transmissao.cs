/*
 * Sends Conam 2.0 requests as SOAP over HTTPS and hands back the unwrapped answer. Each operation
 * method picks an endpoint URL from the SIS_ServicoNFSe configuration and an operation name.
 * TransmitirNFSe wraps the caller's document in an envelope named after that operation and posts
 * it. RemoveEnvelope then extracts the matching ws_nfe response element. HTTP errors are rethrown
 * as plain exceptions carrying the server's response body when there is one.
 */
using System;
using System.IO;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;

namespace Jalritor.NFS_e.Conam_2_0
{
    internal class Transmissao
    {
        private X509Certificate2 _certificado;
        /// <summary>
        /// Source of the endpoint URL for each operation.
        /// </summary>
        private Jalritor.NFS_e.Entidade.SIS_ServicoNFSe _servicoNFSe;

        internal Transmissao(Jalritor.NFS_e.Entidade.SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// The operation name becomes the element inside Body, for example PROCESSARPS gives a
        /// PROCESSARPS element holding the request, so it must be a valid XML name or LoadXml
        /// throws.
        /// </summary>
        private static XmlDocument GeraEnvelope(XmlDocument xml, string metodo)
        {
            string sEnvelope = string.Empty;
            sEnvelope += "<soapenv:Envelope xmlns:soapenv=\"http://schemas.xmlsoap.org/soap/envelope/\" xmlns:nfe=\"NFe\">";
            sEnvelope += "    <soapenv:Header/>";
            sEnvelope += "    <soapenv:Body>";
            sEnvelope += "        <" + metodo + "></" + metodo + ">";
            sEnvelope += "    </soapenv:Body>";
            sEnvelope += "</soapenv:Envelope>";

            // Cria Envelope
            XmlDocument envelope = new XmlDocument();
            envelope.LoadXml(sEnvelope);
            if (envelope.GetElementsByTagName(metodo).Count > 0)
            {
                // The caller's document is changed in place, and its first child must be the XML
                // declaration. If it were the root element instead, the request content would be
                // lost.
                XmlNode dados = envelope.GetElementsByTagName(metodo)[0];

                //Remove o primeiro nó (declaração XML) para evitar duplicidade ao incluir o XML no Envelope
                xml.RemoveChild(xml.FirstChild);

                //Adiciona o XML gerado anteriormente dentro do nó do método
                dados.InnerXml = xml.InnerXml;
            }
            return envelope;
        }

        /// <summary>
        /// Takes the content of the first matching response element among the four known operations
        /// and loads it as a new document, so that content must have a single root element. An
        /// answer matching none of them yields an empty document.
        /// </summary>
        private static XmlDocument RemoveEnvelope(XmlDocument xml)
        {
            // Recupera o retorno
            XmlDocument retorno = new XmlDocument();
            if (xml.GetElementsByTagName("ws_nfe.PROCESSARPSResponse").Count > 0)
            {
                retorno.LoadXml(xml.GetElementsByTagName("ws_nfe.PROCESSARPSResponse")[0].InnerXml);
            }
            else if (xml.GetElementsByTagName("ws_nfe.CONSULTAPROTOCOLOResponse").Count > 0)
            {
                retorno.LoadXml(xml.GetElementsByTagName("ws_nfe.CONSULTAPROTOCOLOResponse")[0].InnerXml);
            }
            else if (xml.GetElementsByTagName("ws_nfe.CONSULTANOTASPROTOCOLOResponse").Count > 0)
            {
                retorno.LoadXml(xml.GetElementsByTagName("ws_nfe.CONSULTANOTASPROTOCOLOResponse")[0].InnerXml);
            }
            else if (xml.GetElementsByTagName("ws_nfe.CANCELANOTAELETRONICAResponse").Count > 0)
            {
                retorno.LoadXml(xml.GetElementsByTagName("ws_nfe.CANCELANOTAELETRONICAResponse")[0].InnerXml);
            }
            
            return retorno;
        }

        public XmlDocument TransmitirNFSe(XmlDocument xmlDoc, string url, string metodo)
        {
            //Gera Envelope
            xmlDoc = GeraEnvelope(xmlDoc, metodo);

            // Faz requisição Web para WebService
            try
            {
                // Both settings are static on ServicePointManager and apply to every
                // HttpWebRequest in the process, not only this one.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                ServicePointManager.ServerCertificateValidationCallback += (sender, cert, chain, error) => CustomValidation(sender, cert, chain, error);
                HttpWebRequest requestNFSe = (HttpWebRequest)WebRequest.Create(url);
                requestNFSe.Method = "POST";
                // -1 is an infinite timeout, so a service that never answers blocks this call.
                requestNFSe.Timeout = -1;
                requestNFSe.ContentType = "text/xml;charset=utf-8";
                // The body is the envelope's markup in UTF-8, matching the charset in ContentType,
                // and ContentLength is the byte count, not the character count.
                byte[] b = Encoding.UTF8.GetBytes(xmlDoc.InnerXml);
                requestNFSe.ContentLength = b.Length;
                // For CONSULTAPROTOCOLO the header becomes NFeaction/AWS_NFE.CONSULTAPROTOCOLO.
                requestNFSe.Headers.Add("SOAPAction", "NFeaction/AWS_NFE." + metodo);
                Stream newStream = requestNFSe.GetRequestStream();
                newStream.Write(b, 0, b.Length);
                newStream.Flush();
                newStream.Close();

                WebResponse response = requestNFSe.GetResponse();
                StreamReader reader = new StreamReader(response.GetResponseStream());
                string soapResult = reader.ReadToEnd();
                response.Close();
                reader.Close();

                // Recupera Retorno do WebService, sem o envelope SOAP
                XmlDocument nfseRetorno = new XmlDocument();
                nfseRetorno.LoadXml(soapResult);
                // The SOAP wrapper is dropped here, so callers read only the operation's return
                // content.
                nfseRetorno = RemoveEnvelope(nfseRetorno);
                return nfseRetorno;
            }
            catch (WebException ex)
            {
                // A WebException with a response, such as an HTTP 500 carrying a SOAP fault,
                // becomes an Exception whose message is that body. Without a response the original
                // message is kept, and other exception types propagate unchanged.
                string erro = ex.Message;
                if (ex.Response != null)
                {
                    using (var errorResponse = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        erro = errorResponse.ReadToEnd();
                    }
                }
                throw (new Exception(erro));
            }
        }

        /// <summary>
        /// Accepts the server certificate only when no SSL policy error was reported.
        /// </summary>
        private static bool CustomValidation(object sender, X509Certificate cert, X509Chain chain, System.Net.Security.SslPolicyErrors error)
        {
            return error == System.Net.Security.SslPolicyErrors.None;
        }

        /// <summary>
        /// Each wrapper pairs a configured URL with its operation name and returns the unwrapped
        /// response markup as a string.
        /// </summary>
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            xmlDoc = TransmitirNFSe(xmlDoc, this._servicoNFSe.URLRecepcionarLoteRPS, "PROCESSARPS");
            return xmlDoc.InnerXml;
        }

        internal string ConsultarSituacaoLoteRpsEnvio(XmlDocument xmlDoc)
        {
            xmlDoc = TransmitirNFSe(xmlDoc, this._servicoNFSe.URLConsultarSituacaoLoteRPS, "CONSULTAPROTOCOLO");
            return xmlDoc.InnerXml;
        }

        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {
            xmlDoc = TransmitirNFSe(xmlDoc, this._servicoNFSe.URLConsultarLoteRPS, "CONSULTANOTASPROTOCOLO");
            return xmlDoc.InnerXml;
        }

        internal string Cancelar(XmlDocument xmlDoc)
        {
            // Cancellation posts to the URL configured as URLConsultarLoteRPS, with the operation
            // name CANCELANOTAELETRONICA.
            xmlDoc = TransmitirNFSe(xmlDoc, this._servicoNFSe.URLConsultarLoteRPS, "CANCELANOTAELETRONICA");
            return xmlDoc.InnerXml;
        }
    }
}
