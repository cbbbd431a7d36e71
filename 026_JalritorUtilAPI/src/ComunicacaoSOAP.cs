/*
 * Posts an XmlDocument as a SOAP request over HttpWebRequest and returns the response parsed into
 * a new XmlDocument. The constructor fixes the URL and optional proxy, and chained setters add a
 * client certificate, extra headers, a content type and a SOAPAction, which Comunicar reads when
 * it builds the request. Comunicar changes process-wide ServicePointManager settings on every
 * call, so they also affect other connections in the process.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;

namespace Jalritor.Util.API
{
    public class ComunicacaoSOAP
    {
        /// <summary>
        /// Extra headers, added after SOAPAction; a null or empty dictionary adds none.
        /// </summary>
        Dictionary<string, string> _dictHeaders;
        private string _contentType;
        private string _soapAction;
        private X509Certificate2 certificado = null;
        private string url = string.Empty;
        private WebProxy proxy = null;
        public ComunicacaoSOAP(string url, WebProxy proxy = null)
        {
            this.url = url;
            this.proxy = proxy;
        }

        public ComunicacaoSOAP asCertificate(X509Certificate2 certificado)
        {
            this.certificado = certificado;
            return this;
        }

        public ComunicacaoSOAP asParameterHeaders(Dictionary<string, string> dictHeaders)
        {
            _dictHeaders = dictHeaders;
            return this;
        }

        public ComunicacaoSOAP asContentType(string contentType)
        {
            _contentType = contentType;
            return this;
        }

        public ComunicacaoSOAP asSOAPAction(string soapAction)
        {
            _soapAction = soapAction;
            return this;
        }

        public XmlDocument Comunicar(XmlDocument xmlDocument)
        {
            try
            {
                // Assigns rather than ORs, so TLS 1.2 becomes the only enabled protocol for the
                // whole process.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                // Removes and re-adds the handler so the global callback list holds a single copy;
                // it only accepts certificates with no policy errors.
                ServicePointManager.ServerCertificateValidationCallback -= CustomValidation;
                ServicePointManager.ServerCertificateValidationCallback += CustomValidation;
                HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(url);
                httpWebRequest.Method = "POST";
                // -1 means no request timeout, so a server that never answers blocks this call
                // indefinitely.
                httpWebRequest.Timeout = -1;
                byte[] requestData = Encoding.UTF8.GetBytes(xmlDocument.InnerXml);
                // ContentLength must equal the UTF-8 byte count, not the character count, and must
                // be set before the request stream is opened.
                httpWebRequest.ContentLength = requestData.Length;
                // Without asContentType, the SOAP 1.2 media type is used; a service expecting
                // text/xml needs it set explicitly.
                if (!string.IsNullOrEmpty(_contentType))
                    httpWebRequest.ContentType = _contentType;
                else
                    httpWebRequest.ContentType = "application/soap+xml; charset=utf-8";
                // The SOAPAction header is always sent, as an empty value when no action was
                // given.
                if (!string.IsNullOrWhiteSpace(_soapAction))
                    httpWebRequest.Headers.Add("SOAPAction", _soapAction);
                else
                    httpWebRequest.Headers.Add("SOAPAction", "");

                if (_dictHeaders?.Count > 0)
                {
                    foreach (var header in _dictHeaders)
                    {
                        httpWebRequest.Headers.Add(header.Key, header.Value);
                    }
                }

                if (certificado != null)
                {
                    httpWebRequest.ClientCertificates.Add(certificado);
                }

                if (proxy != null)
                {
                    httpWebRequest.Proxy = proxy;
                }

                Stream requestStream = httpWebRequest.GetRequestStream();
                requestStream.Write(requestData, 0, requestData.Length);
                requestStream.Flush();
                // The request stream must be closed before GetResponse sends the request and waits
                // for the answer.
                requestStream.Close();

                // Captura do RESPOSE
                WebResponse response = httpWebRequest.GetResponse();
                StreamReader streamReader = new StreamReader(response.GetResponseStream());
                string responseString = streamReader.ReadToEnd();
                response.Close();
                streamReader.Close();

                XmlDocument documentoRetorno = new XmlDocument();
                documentoRetorno.LoadXml(responseString);
                return documentoRetorno;
            }
            catch (WebException ex)
            {
                // An HTTP error status arrives as a WebException. If the server sent a non-blank
                // body, such as a SOAP fault, that body replaces the status text as the message.
                // Other exceptions, including parse errors of the response XML, pass through
                // unchanged.
                string mensagem = ex.Message;

                if(ex.Response != null)
                {
                    using (StreamReader reader = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        string sResult = reader.ReadToEnd();
                        if (!string.IsNullOrWhiteSpace(sResult))
                        {
                            mensagem = sResult;
                        }
                    }
                }
                
                throw new Exception(mensagem);
            }
        }
        private static bool CustomValidation(object sender, X509Certificate cert, X509Chain chain, System.Net.Security.SslPolicyErrors error)
        {
            return error == System.Net.Security.SslPolicyErrors.None;
        }
    }
}
