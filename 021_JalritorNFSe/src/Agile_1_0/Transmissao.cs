/*
 * Posts XML requests over HTTPS to the NFSe endpoints configured in SIS_ServicoNFSe, presenting
 * the caller's client certificate, and returns the reply as an XML string. Each operation method
 * picks one URL from the configuration and delegates to Transmitir; the two query methods first
 * block the calling thread for five seconds.
 */
using Jalritor.NFS_e.Agile_1_0.Serializacao;
using Jalritor.NFS_e.Entidade;
using System;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
using System.Xml;

namespace Jalritor.NFS_e.Agile_1_0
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
        /// Accepts the server certificate only when no SSL policy errors were reported.
        /// </summary>
        private static bool CustomValidation(object sender, X509Certificate cert, X509Chain chain, System.Net.Security.SslPolicyErrors error)
        {
            return error == System.Net.Security.SslPolicyErrors.None;
        }

        /// <summary>
        /// Blocks until the POST completes; the body is read and parsed whatever the HTTP status,
        /// so a non-XML body ends in an exception rather than a returned string.
        /// </summary>
        public string Transmitir(XmlDocument xml, string url)
        {
            try
            {
                var httpClientHandler = new System.Net.Http.HttpClientHandler();
                string stringContent = "";
                // Manual makes the handler present the certificate added on the next line during
                // the TLS handshake.
                httpClientHandler.ClientCertificateOptions = ClientCertificateOption.Manual;
                httpClientHandler.ClientCertificates.Add(_certificado);
                httpClientHandler.ServerCertificateCustomValidationCallback += (sender, cert, chain, sslPolicyErrors) => CustomValidation(sender, cert, chain, sslPolicyErrors);
                using (var client = new System.Net.Http.HttpClient(httpClientHandler))
                {
                    // -1 ms is the infinite timeout value, so the call waits however long the
                    // service takes.
                    client.Timeout = TimeSpan.FromMilliseconds(-1);
                    client.DefaultRequestHeaders.Accept.Add(new MediaTypeWithQualityHeaderValue("application/xml"));
                    HttpContent content = new StringContent(xml.InnerXml, System.Text.Encoding.UTF8, "application/xml");
                    var response = client.PostAsync(url, content).Result;
                    stringContent = response.Content.ReadAsStringAsync().Result;
                }

                XmlDocument xmlRetorno = new XmlDocument();
                xmlRetorno.LoadXml(stringContent);

                // Returns the reply as re-serialized by XmlDocument after parsing.
                return xmlRetorno.InnerXml;

            }
            catch (WebException ex)
            {
                var error = ex.Message;
                // When the WebException carries a response, its body replaces the message so the
                // service's own error text reaches the caller.
                if (ex.Response != null)
                {
                    using (var reader = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        error = reader.ReadToEnd();
                    }
                }

                throw new Exception(error);
            }
            catch (Exception ex)
            {
                // Other failures are rewrapped as a plain Exception that keeps the original
                // message and inner exception.
                throw new Exception(ex.Message, ex);
            }
        }

        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc, X509Certificate2 certi)
        {
            return this.Transmitir(xmlDoc, _servicoNFSe.URLRecepcionarLoteRPS);
        }

        internal string ConsultarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            Thread.Sleep(5000); //Faz o sistema travar por cinco segundos e aguarda a saída do WebService
            return this.Transmitir(xmlDoc, _servicoNFSe.URLConsultarLoteRPS);
        }

        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            Thread.Sleep(5000); //Faz o sistema travar por cinco segundos e aguarda a saída do WebService
            return this.Transmitir(xmlDoc, _servicoNFSe.URLConsultarNfsePorRPS);
        }

        internal string Cancelar(XmlDocument xmlDoc)
        {
            return this.Transmitir(xmlDoc, _servicoNFSe.URLCancelarNfse);
        }
    }
}
