/*
 * Sends the request documents built by the consultation classes to the municipal SOAP service and
 * returns its raw XML reply. Each wrapper keeps only the children of its request's root element
 * and wraps them through GeraEnvelope in a SOAP envelope under an nfse-prefixed operation element.
 * It then posts the envelope through TransmitirNFSe with its own SOAPAction. All four wrappers
 * post to the same configured URL, URLRecepcionarLoteRPS.
 */
using System;
using System.Text;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using System.Security.Cryptography.X509Certificates;
using System.Net;
using System.IO;
using System.Net.Security;

namespace Jalritor.NFS_e.Citta_2_03
{
    class Transmissao
    {
        private X509Certificate2 _certificado;
        /// <summary>
        /// This provides URLRecepcionarLoteRPS, the endpoint every wrapper posts to.
        /// </summary>
        private SIS_ServicoNFSe _servicoNFSe;
        private CAD_NFSe _nfse;

        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado, CAD_NFSe nfse)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
            _nfse = nfse;
        }

        /// <summary>
        /// Builds the envelope by string concatenation and inserts xml unescaped, so xml must be a
        /// well-formed fragment. For Metodo "ConsultarLoteRpsEnvio" the payload sits inside
        /// nfse:ConsultarLoteRpsEnvio in the Body. LoadXml throws if the result is malformed.
        /// </summary>
        static XmlDocument GeraEnvelope(string xml, string Metodo)
        {
            // envelopamento
            string Raiz_envelopada = string.Empty;
            Raiz_envelopada = "<soapenv:Envelope xmlns:soapenv=\"http://schemas.xmlsoap.org/soap/envelope/\" xmlns:nfse=\"http://nfse.abrasf.org.br\" xmlns:nfs=\"http://localhost:8080/nfse/services/nfseSOAP?wsdl\">";
            Raiz_envelopada += "   <soapenv:Header/> ";
            Raiz_envelopada += "   <soapenv:Body> ";
            Raiz_envelopada += "       <nfse:" + Metodo + "> ";
            Raiz_envelopada += xml;
            Raiz_envelopada += "       </nfse:" + Metodo + ">";
            Raiz_envelopada += "   </soapenv:Body> ";
            Raiz_envelopada += "</soapenv:Envelope> ";

            XmlDocument xmlDocEnvelope = new XmlDocument();
            xmlDocEnvelope.LoadXml(Raiz_envelopada);
            return xmlDocEnvelope;
        }

        public XmlDocument TransmitirNFSe(XmlDocument xmlDoc, string url, string SOAPAction)
        {

            try
            {
                // Both settings are process-wide and apply to every later HttpWebRequest in the
                // process, not just this one.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                ServicePointManager.ServerCertificateValidationCallback += CustomValidation;

                // Cria a resposta de requisição.
                HttpWebRequest request = (HttpWebRequest)WebRequest.Create(url);
                request.Method = "POST";
                // A value of -1 means the request waits with no time limit.
                request.Timeout = -1;
                request.ContentType = "text/xml; charset=utf-8";

                // UTF8Encoding(false) writes no byte-order mark. ContentLength counts bytes, not
                // characters, so "ç" adds 2.
                byte[] byteArray = new UTF8Encoding(false).GetBytes(xmlDoc.InnerXml);
                request.ContentLength = byteArray.Length;

                request.Headers.Add("SOAPAction", SOAPAction);

                // Adicionar XML
                Stream dataStream = request.GetRequestStream();
                dataStream.Write(byteArray, 0, byteArray.Length);
                dataStream.Flush();
                dataStream.Close();

                WebResponse response = request.GetResponse();
                StreamReader reader = new StreamReader(response.GetResponseStream());
                String result = reader.ReadToEnd();
                response.Close();
                reader.Close();

                XmlDocument doc = new XmlDocument();
                // A non-XML response body throws XmlException here, and it is not caught below.
                doc.LoadXml(result);

                return doc;
            }
            catch (WebException ex)
            {
                // When the server answered with an error status, its body, such as a SOAP fault,
                // becomes the exception message instead of the transport text.
                string msg = ex.Message;
                if (ex.Response != null)
                {
                    using (var reader = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        msg = reader.ReadToEnd();
                    }
                }

                throw new Exception(msg);
            }
        }

        private static bool CustomValidation(Object sender, X509Certificate cert, X509Chain chain, SslPolicyErrors error)
        {
            // Accepts the server certificate only when SslPolicyErrors is None.
            return error == SslPolicyErrors.None;
        }

        // Encapsulamentos dos métodos de consulta do serviço (apenas para visualizar os métodos no código)

        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            // GetElementsByTagName is case-sensitive and this root is spelled "gerarNfseEnvio". If
            // no element has that name, [0] is null and InnerXml throws.
            xmlDoc = GeraEnvelope(xmlDoc.GetElementsByTagName("gerarNfseEnvio")[0].InnerXml, "GerarNfseEnvio");
            xmlDoc = this.TransmitirNFSe(xmlDoc, _servicoNFSe.URLRecepcionarLoteRPS, "http://citta.inf.br:888/nfse/services/GerarNfse");
            return xmlDoc.InnerXml;
        }

        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {
            xmlDoc = GeraEnvelope(xmlDoc.GetElementsByTagName("consultarLoteRpsEnvio")[0].InnerXml, "ConsultarLoteRpsEnvio");
            xmlDoc = this.TransmitirNFSe(xmlDoc, _servicoNFSe.URLRecepcionarLoteRPS, "http://citta.inf.br:888/nfse/services/ConsultarLoteRps");
            return xmlDoc.InnerXml;
        }

        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {
            xmlDoc = GeraEnvelope(xmlDoc.GetElementsByTagName("ConsultarNfseRpsEnvio")[0].InnerXml, "ConsultarNfseRpsEnvio");
            xmlDoc = this.TransmitirNFSe(xmlDoc, _servicoNFSe.URLRecepcionarLoteRPS, "http://citta.inf.br:888/nfse/services/ConsultarNfseRps");
            return xmlDoc.InnerXml;
        }

        internal string Cancelar(XmlDocument xmlDoc)
        {
            xmlDoc = GeraEnvelope(xmlDoc.GetElementsByTagName("CancelarNfseEnvio")[0].InnerXml, "CancelarNfseEnvio");
            xmlDoc = this.TransmitirNFSe(xmlDoc, _servicoNFSe.URLRecepcionarLoteRPS, "http://citta.inf.br:888/nfse/services/CancelarNfse");
            return xmlDoc.InnerXml;
        }
    }
}
