/*
 * Sends a SOAP envelope by HTTP POST with a client certificate and parses the reply into an
 * XmlDocument. A failure reported as WebException is rethrown as a plain Exception whose message
 * is the server's response body when there is one, or else the exception's own message.
 */
using System;
using System.IO;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Xml;

namespace Jalritor.NF_e.UtilNFe
{
    public class Transmissao
    {
        public XmlDocument TransmitirNFE(XmlDocument xmlSOAPEnvelope, X509Certificate2 certificado, string url, WebProxy proxy, bool TransmitirNFe4_00 = true)
        {
            try
            {
                // These ServicePointManager settings are process-wide, so they apply to every
                // later request in the process, not only this one.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                ServicePointManager.ServerCertificateValidationCallback += new System.Net.Security.RemoteCertificateValidationCallback(CustomValidation);

                var webRequest = (HttpWebRequest)WebRequest.Create(url);

                webRequest.Method = "POST";
                // A value of -1 means no timeout, so GetRequestStream and GetResponse wait without
                // limit.
                webRequest.Timeout = -1;
                webRequest.ContentType = "application/soap+xml; charset=utf-8";

                var buffer = System.Text.Encoding.UTF8.GetBytes(xmlSOAPEnvelope.InnerXml);

                // ContentLength is the UTF-8 byte count, which exceeds the character count when
                // the XML holds accented text.
                webRequest.ContentLength = buffer.Length;
                webRequest.ClientCertificates.Add(certificado);
                webRequest.Headers.Add("SOAPAction", "");

                if (proxy != null) {
                    webRequest.Proxy = proxy;                
                }

                var postData = webRequest.GetRequestStream();
                postData.Write(buffer, 0, buffer.Length);
                postData.Flush();
                postData.Close();

                // The body is fully written and closed before GetResponse. An HTTP error status
                // raises a WebException, which is handled below.
                WebResponse wrResponse = webRequest.GetResponse();
                StreamReader leitorResposta = new StreamReader(wrResponse.GetResponseStream());

                string stringContent = leitorResposta.ReadToEnd();
                wrResponse.Close();
                leitorResposta.Close();

                XmlDocument XmlResult = new XmlDocument();
                // A reply that is not well-formed XML throws an XmlException, which the
                // WebException handler does not catch.
                XmlResult.LoadXml(stringContent);

                return XmlResult;
            }
            catch (WebException ex)
            {
                string result = ex.Message;

                if (ex.Response != null)
                {
                    using (var stream = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        result = stream.ReadToEnd();
                    }
                }

                throw new Exception(result);
            }
        }

        /// <summary>
        /// Accepts the server certificate only when SslPolicyErrors reports no errors.
        /// </summary>
        private static bool CustomValidation(object sender, X509Certificate cert, X509Chain chain, System.Net.Security.SslPolicyErrors error)
        {
            return error == System.Net.Security.SslPolicyErrors.None;
        }
    }
}
