/*
 * Sends NFSe XML requests as SOAP posts authenticated with a client certificate, then unwraps the
 * replies. EnviarLoteRpsEnvio, ConsultarNFSeRpsEnvio and Cancelar all run the same three steps.
 * First, GeraEnvelope embeds the request in an envelope that also carries the Username, Password
 * and Prefeitura values from SIS_ServicoNFSe. Next, TransmitirNFSe posts it to the operation's URL
 * with a SOAPAction header. Finally, RemoveEnvelope extracts the payload from the reply. The
 * settings and certificate given to the constructor are shared by all three operations.
 */
using System;
using System.IO;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;

using Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e.DataSmart_2_01
{
    internal class Transmissao
    {
        private X509Certificate2 _certificado;
        private SIS_ServicoNFSe _servicoNFSe;

        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// The nfseCabecMsg element keeps the literal text "XML"; only nfseDadosMsg is replaced.
        /// Credentials go through SecurityElement.Escape, so a password such as "a&amp;b" becomes
        /// "a&amp;amp;b" and does not break the envelope.
        /// </summary>
        static XmlDocument GeraEnvelope(XmlDocument xmlAssinado, string Metodo, SIS_ServicoNFSe servicoNFSe)
        {
            string XMLWebService = string.Empty;
            XMLWebService = "<?xml version=\"1.0\"?>";
            XMLWebService += "<soapenv:Envelope xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:soapenv=\"http://schemas.xmlsoap.org/soap/envelope/\" xmlns:dat=\"http://www.datasmart.com.br/\">";
            XMLWebService += "      <soapenv:Body>";
            XMLWebService += "      <dat:" + Metodo + " soapenv:encodingStyle=\"http://schemas.xmlsoap.org/soap/encoding/\">";
            XMLWebService += "         <parameters xsi:type=\"nfse:" + Metodo + "\" xmlns:nfse=\"http://www.abrasf.org.br/nfse.xsd\">";
            XMLWebService += "            <nfseCabecMsg xsi:type=\"xsd:string\">XML</nfseCabecMsg>";
            XMLWebService += "            <nfseDadosMsg xsi:type=\"xsd:string\">XML</nfseDadosMsg>";
            XMLWebService += "            <Username xsi:type=\"xsd:string\">" + System.Security.SecurityElement.Escape(servicoNFSe.Username) + "</Username>";
            XMLWebService += "            <Password xsi:type=\"xsd:string\">" + System.Security.SecurityElement.Escape(servicoNFSe.Password) + "</Password>";
            XMLWebService += "            <Prefeitura xsi:type=\"xsd:string\">" + System.Security.SecurityElement.Escape(servicoNFSe.BancoPrefeitura) + "</Prefeitura>";
            XMLWebService += "         </parameters>";
            XMLWebService += "      </dat:" + Metodo + ">";
            XMLWebService += "   </soapenv:Body>";
            XMLWebService += "</soapenv:Envelope>";

            XmlDocument docXml = new XmlDocument();
            docXml.LoadXml(XMLWebService);

            if (docXml.GetElementsByTagName("nfseDadosMsg").Count > 0)
            {
                XmlNode nfseDadosMsg = docXml.GetElementsByTagName("nfseDadosMsg")[0];
                // The caller's first child, the XML declaration, is removed because a declaration
                // cannot sit inside an element. This changes the caller's document. Assigning
                // InnerXml parses the request as child elements, not escaped text.
                xmlAssinado.RemoveChild(xmlAssinado.FirstChild);
                nfseDadosMsg.InnerXml = xmlAssinado.InnerXml;
            }

            return docXml;
        }

        /// <summary>
        /// The reply's outputXML text is itself an XML string, so it is parsed into a new document.
        /// Each known wrapper that is present is then stripped by reloading the document from the
        /// wrapper's inner markup, in the order shown.
        /// </summary>
        static XmlDocument RemoveEnvelope(XmlDocument xmlRetorno)
        {
            XmlDocument docXml = new XmlDocument();

            if (xmlRetorno.GetElementsByTagName("outputXML").Count > 0)
            {
                docXml.LoadXml(xmlRetorno.GetElementsByTagName("outputXML")[0].InnerText);
            }

            if (docXml.GetElementsByTagName("ns2:GerarNfseResposta").Count > 0)
            {
                docXml.LoadXml(docXml.GetElementsByTagName("ns2:GerarNfseResposta")[0].InnerXml);
            }

            if (docXml.GetElementsByTagName("CompNfse").Count > 0)
            {
                docXml.LoadXml(docXml.GetElementsByTagName("CompNfse")[0].InnerXml);
            }

            if (docXml.GetElementsByTagName("ns2:CancelarNfseResposta").Count > 0)
            {
                docXml.LoadXml(docXml.GetElementsByTagName("ns2:CancelarNfseResposta")[0].InnerXml);
            }

            // Every "ns2:" text is removed, so callers can find elements such as Codigo or InfNfse
            // by their plain names.
            docXml.InnerXml = docXml.InnerXml.Replace("ns2:", "");

            return docXml;
        }

        public XmlDocument TransmitirNFSe(XmlDocument xmlSOAPEnvelope, X509Certificate2 certificado, string url, string SOAPAction)
        {
            try
            {
                // The server certificate is accepted only when TLS reports no policy errors.
                ServicePointManager.ServerCertificateValidationCallback += new System.Net.Security.RemoteCertificateValidationCallback(CustomValidation);
                HttpWebRequest httpRequest = (HttpWebRequest)WebRequest.Create(url);
                httpRequest.Method = "POST";
                // A timeout of -1 is Timeout.Infinite, so the request waits for the server without
                // limit.
                httpRequest.Timeout = -1;
                httpRequest.ContentType = "text/xml;charset=UTF-8";

                // UTF-8 encoding matches the charset the header declares, so accented text is sent intact.
                byte[] bytes = Encoding.UTF8.GetBytes(xmlSOAPEnvelope.InnerXml);
                // The length is in bytes after encoding, which can exceed the string length
                // because UTF-8 uses several bytes for non-ASCII chars.
                httpRequest.ContentLength = bytes.Length;
                // The certificate is presented to the server for client authentication during the
                // TLS handshake.
                httpRequest.ClientCertificates.Add(certificado);
                httpRequest.Headers.Add("SOAPAction", SOAPAction);

                Stream requestStream = httpRequest.GetRequestStream();
                requestStream.Write(bytes, 0, bytes.Length);
                requestStream.Flush();
                requestStream.Close();

                // GetResponse throws WebException for error HTTP statuses, which the catch below
                // handles.
                WebResponse resposta = httpRequest.GetResponse();
                StreamReader streamReader = new StreamReader(resposta.GetResponseStream());
                string RetornoWS = streamReader.ReadToEnd();

                resposta.Close();
                streamReader.Close();

                XmlDocument docRetorno = new XmlDocument();
                docRetorno.LoadXml(RetornoWS);

                return docRetorno;
            }
            catch (WebException webex)
            {
                // If the server sent a body, such as a SOAP fault, that body replaces the message.
                // Either way it is rethrown as a plain Exception, so the status code is not kept.
                string result = webex.Message;

                if (webex.Response != null)
                {
                    using (var stream = new StreamReader(webex.Response.GetResponseStream()))
                    {
                        result = stream.ReadToEnd();
                    }
                }

                throw new Exception(result);
            }
        }

        private static bool CustomValidation(Object sender, X509Certificate cert, X509Chain chain, System.Net.Security.SslPolicyErrors error)
        {
            return error == System.Net.Security.SslPolicyErrors.None;
        }

        /// <summary>
        /// Lot sending uses the GerarNfse method, the URLRecepcionarLoteRPS address and the
        /// matching SOAPAction.
        /// </summary>
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            xmlDoc = GeraEnvelope(xmlDoc, "GerarNfse", _servicoNFSe);
            xmlDoc = TransmitirNFSe(xmlDoc, _certificado, _servicoNFSe.URLRecepcionarLoteRPS, "http://www.datasmart.com.br/GerarNfse");
            xmlDoc = RemoveEnvelope(xmlDoc);
            return xmlDoc.InnerXml;
        }

        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            xmlDoc = GeraEnvelope(xmlDoc, "ConsultarNfsePorRps", _servicoNFSe);
            xmlDoc = TransmitirNFSe(xmlDoc, _certificado, _servicoNFSe.URLConsultarNfse, "http://www.datasmart.com.br/ConsultarNfsePorRps");
            xmlDoc = RemoveEnvelope(xmlDoc);
            return xmlDoc.InnerXml;
        }

        /// <summary>
        /// Cancellation uses the CancelarNfse method and URL. The ns2:CancelarNfseResposta wrapper
        /// is stripped in RemoveEnvelope.
        /// </summary>
        internal string Cancelar(XmlDocument xmlDoc)
        {
            xmlDoc = GeraEnvelope(xmlDoc, "CancelarNfse", _servicoNFSe);
            xmlDoc = TransmitirNFSe(xmlDoc, _certificado, _servicoNFSe.URLCancelarNfse, "http://www.datasmart.com.br/CancelarNfse");
            xmlDoc = RemoveEnvelope(xmlDoc);
            return xmlDoc.InnerXml;
        }
    }
}
