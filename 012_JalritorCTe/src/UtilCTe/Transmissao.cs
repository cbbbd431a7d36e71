using System;
using System.IO;
using System.Net;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Xml;

namespace Jalritor.CT_e.UtilCTe
{
    public class Transmissao
    {
        /// <summary>
        /// Posts the SOAP envelope with the client certificate over TLS 1.2 and returns the
        /// response parsed as XML. A WebException comes back as a plain Exception carrying only
        /// text.
        /// </summary>
        public XmlDocument TransmitirCTE(XmlDocument xmlSOAPEnvelope, X509Certificate2 certificado, string url, WebProxy proxy = null)
        {
            try
            {
                // *** Força o uso do TLS 1.2 para as transmissões de arquivo
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                //Valida o certificado do servidor
                ServicePointManager.ServerCertificateValidationCallback += new RemoteCertificateValidationCallback(CustomValidation);

                //Cria Requisição                
                HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(url);

                //Configura a requisição
                httpWebRequest.Method = "POST";
                // -1 is Timeout.Infinite, so GetRequestStream and GetResponse wait with no time
                // limit.
                httpWebRequest.Timeout = -1;
                httpWebRequest.ContentType = "application/soap+xml; charset=utf-8";

                //Escreve Xml
                byte[] bytes;
                //Converte o arquivo soap em array de bytes
                bytes = System.Text.Encoding.UTF8.GetBytes((xmlSOAPEnvelope).InnerXml);

                //Seta o tamanho do arquivo
                httpWebRequest.ContentLength = bytes.Length;

                //Adicionar Certificado na requisição                
                httpWebRequest.ClientCertificates.Add(certificado);

                httpWebRequest.Headers.Add("SOAPAction", "");

                // With a null proxy the request keeps the default proxy configuration.
                if (proxy != null)
                {
                    httpWebRequest.Proxy = proxy;
                }

                //Pega o stream da requisição.
                Stream requestStream = httpWebRequest.GetRequestStream();

                //Escreve bytes do arquivo no caminho do post de xml.
                requestStream.Write(bytes, 0, bytes.Length);
                requestStream.Flush();

                //Fechar stream
                requestStream.Close();

                //Captura resposta
                WebResponse webResponse = httpWebRequest.GetResponse();
                StreamReader leitor = new StreamReader(webResponse.GetResponseStream());
                string strRetorno = leitor.ReadToEnd();

                //Fechando conexão
                webResponse.Close();
                leitor.Close();

                XmlDocument xmlRetorno = new XmlDocument();
                // A response body that is not XML throws XmlException here. The WebException
                // handler does not catch it, so it reaches the caller unchanged.
                xmlRetorno.LoadXml(strRetorno);

                return xmlRetorno;
            }
            catch (WebException exception)
            {
                string erro = exception.Message;

                // Error statuses still carry a body, for example a SOAP fault. When one exists, it
                // replaces the exception message as the text thrown.
                if (exception.Response != null)
                {
                    using (var stream = new StreamReader(exception.Response.GetResponseStream()))
                    {
                        erro = stream.ReadToEnd();
                    }
                }

                throw new Exception(erro);
            }
        }

        /// <summary>
        /// Accepts the server certificate only when there are no SSL policy errors.
        /// </summary>
        private static bool CustomValidation(object sender, X509Certificate cert, X509Chain chain, SslPolicyErrors error)
        {
            return error == SslPolicyErrors.None;
        }
    }
}
