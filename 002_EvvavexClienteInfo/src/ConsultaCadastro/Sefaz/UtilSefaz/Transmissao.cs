/*
 * Posts a SOAP envelope over HTTPS with a client certificate and returns the reply parsed as XML.
 * The call is synchronous with no timeout. An HTTP error becomes a plain Exception whose message
 * is the response body when the server sent one, so Consultar records the service's own fault
 * text.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;

namespace Evvavex.ClienteInfo.ConsultaCadastro.Sefaz.UtilSefaz
{
    internal class Transmissao
    {
        public XmlDocument TransmitirSefaz(
            XmlDocument xmlSOAPEnvelope, X509Certificate2 certificado,
            string url, WebProxy proxy = null)
        {
            try
            {
                // Both settings are process-wide statics. TLS 1.2 applies to every later
                // connection, and CustomValidation is appended to the shared callback on each
                // call.
                ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
                ServicePointManager.ServerCertificateValidationCallback += new RemoteCertificateValidationCallback(CustomValidation);

                HttpWebRequest httpWebRequest = (HttpWebRequest)HttpWebRequest.Create(url);
                httpWebRequest.Method = "POST";
                // -1 is Timeout.Infinite, so an unresponsive server blocks the call indefinitely.
                httpWebRequest.Timeout = -1;
                httpWebRequest.ContentType = "application/soap+xml; charset=utf-8";

                byte[] byteArray = Encoding.ASCII.GetBytes(xmlSOAPEnvelope.InnerXml);
                httpWebRequest.ContentLength = byteArray.Length;
                // The caller's certificate is presented in the TLS handshake for client
                // authentication.
                httpWebRequest.ClientCertificates.Add(certificado);

                // MT erra quando define o header SOAPAction.
                if (!url.Contains("sefaz.mt.gov.br")) httpWebRequest.Headers.Add("SOAPAction", "");

                if (proxy != null) httpWebRequest.Proxy = proxy;

                using (var streamOut = httpWebRequest.GetRequestStream())
                {
                    streamOut.Write(byteArray, 0, byteArray.Length);
                }

                using (HttpWebResponse response = (HttpWebResponse)httpWebRequest.GetResponse())
                {
                    using (var stReader = new StreamReader(response.GetResponseStream()))
                    {
                        string respostaWS = stReader.ReadToEnd();
                        XmlDocument xmlRetorno = new XmlDocument();
                        // With no resolver, external DTDs or entities referenced by the reply are
                        // not fetched.
                        xmlRetorno.XmlResolver = null;
                        xmlRetorno.LoadXml(respostaWS);
                        return xmlRetorno;
                    }
                }
            }
            catch (WebException ex)
            {
                string resposta = ex.Message;
                if (ex.Response != null)
                {
                    using (var stReader = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        resposta = stReader.ReadToEnd();
                    }
                }
                // Only WebException is caught here. Other failures, such as a malformed URL or
                // unparseable reply, propagate unchanged to Consultar.
                throw new Exception(resposta);
            }
        }

        private static bool CustomValidation(object sender, X509Certificate cert, X509Chain chain, SslPolicyErrors error)
        {
            return error == SslPolicyErrors.None;
        }

    }
}
