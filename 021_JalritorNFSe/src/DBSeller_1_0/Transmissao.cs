/*
 * Sends NFS-e service requests as SOAP posts and returns the payload found in the reply. Each
 * service method wraps the caller's XML with GeraEnvelope, posts it with TransmitirNFSe, then
 * unwraps the answer with RemoveEnvelope and returns its InnerXml. Every service method here posts
 * to the URLRecepcionarLoteRPS of the SIS_ServicoNFSe given to the constructor, and each differs
 * from the others only in the operation name placed in the body.
 */
using Jalritor.NFS_e.UtilNfse;
using System;
using System.Net;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;

namespace Jalritor.NFS_e.DBSeller_1_0
{
    class Transmissao
    {
        private X509Certificate2 _certificado;
        private Entidade.SIS_ServicoNFSe _servicoNFSe;

        internal Transmissao(Entidade.SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            this._certificado = certificado;
            this._servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// Builds the envelope as text. The request XML goes inside a CDATA section of an
        /// &lt;xml&gt; element under the operation element, so the server receives it as one string
        /// rather than as child nodes. The service URL doubles as the namespace URI bound to the
        /// operation prefix.
        /// </summary>
        private static XmlDocument GeraEnvelope(String xml, string metodo, string url, int tipoAmbiente)
        {
            string titulo = "hom";
            // tipoAmbiente 1 selects the "prod" prefix, and any other value, such as 2, gives
            // "hom". Only the prefix name changes; the namespace URI stays the url passed in.
            if (tipoAmbiente == 1)
                titulo = "prod";
            string requestSoap = string.Empty;
            requestSoap = "<soapenv:Envelope xmlns:soapenv=\"http://schemas.xmlsoap.org/soap/envelope/\"";
            requestSoap += " xmlns:" + titulo + "=\"" + url + "\">";
            requestSoap += "   <soapenv:Header/> ";
            requestSoap += "   <soapenv:Body> ";
            requestSoap += "       <" + titulo + ":" + metodo + ">";
            requestSoap += "           <xml>";
            // The XML declaration is added here, so the payload text placed after it should not
            // start with a declaration of its own.
            requestSoap += "               <![CDATA[<?xml version=\"1.0\" encoding=\"UTF-8\"?>";
            requestSoap += xml;
            requestSoap += "               ]]>";
            requestSoap += "           </xml>";
            requestSoap += "       </" + titulo + ":" + metodo + ">";
            requestSoap += "   </soapenv:Body> ";
            requestSoap += "</soapenv:Envelope> ";
            XmlDocument soapEnvelopeDocument = new XmlDocument();
            // Parsing checks only the envelope, before any network call; the payload inside the
            // CDATA is kept as text and is not parsed.
            soapEnvelopeDocument.LoadXml(requestSoap);
            return soapEnvelopeDocument;
        }

        /// <summary>
        /// Parses the text of the first &lt;return&gt; element of the SOAP reply as a document of
        /// its own, then removes every occurrence of the text "ii:" from its markup. When the reply
        /// has no &lt;return&gt;, an empty XmlDocument is returned and its InnerXml is the empty
        /// string.
        /// </summary>
        private static XmlDocument RemoveEnvelope(XmlDocument xmlDoc)
        {
            //Retira o envelope deixando o return dentro do body
            XmlDocument returnDocument = new XmlDocument();
            if (xmlDoc.GetElementsByTagName("return").Count > 0)
            {
                try
                {
                    returnDocument.LoadXml(xmlDoc.GetElementsByTagName("return")[0].InnerText);
                }
                catch (Exception)
                {
                    // Return text that is not XML, such as a plain message from the server, is
                    // raised as NFSeCustomException carrying that text.
                    throw new NFSeCustomException(xmlDoc.GetElementsByTagName("return")[0].InnerText);
                }
               
            }


            //Elimina caracteres que possam atrapalhar o parse do XML
            if (returnDocument.DocumentElement != null)
                returnDocument.InnerXml = returnDocument.InnerXml.Replace("ii:", "");

            return returnDocument;
        }

        /// <summary>
        /// Posts the serialized document to url and parses the response body as XML. An HTTP error
        /// arrives as WebException, and its response body, or the exception message when there is
        /// none, is rethrown as a plain Exception, so callers keep the server's text but not the
        /// status code. Other exceptions pass through unchanged.
        /// </summary>
        public XmlDocument TransmitirNFSe(XmlDocument xmlDoc, string url)
        {
            try
            {

                HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(url);
                httpWebRequest.ServerCertificateValidationCallback = CustomValidation;
                httpWebRequest.Method = "POST";
                // -1 is Timeout.Infinite, so the call waits for the server without limit.
                httpWebRequest.Timeout = -1;
                httpWebRequest.ContentType = "text/xml; charset=utf-8";
                // ContentLength must be the UTF-8 byte count, not the character count; "ç" is one
                // character but two bytes.
                byte[] data = Encoding.UTF8.GetBytes(xmlDoc.InnerXml);
                httpWebRequest.ContentLength = data.Length;
                // The SOAPAction header is sent empty, so the operation is identified only by the
                // element name in the body.
                httpWebRequest.Headers.Add("SOAPAction", "");

                var stream = httpWebRequest.GetRequestStream();
                stream.Write(data, 0, data.Length);
                stream.Flush();
                stream.Close();
                WebResponse webResponse = httpWebRequest.GetResponse();
                var reader = new System.IO.StreamReader(webResponse.GetResponseStream());
                var responseString = reader.ReadToEnd();
                webResponse.Close();
                reader.Close();

                XmlDocument xmlRequest = new XmlDocument();
                // A reply body that is not XML throws XmlException here, outside the WebException
                // handler.
                xmlRequest.LoadXml(responseString);
                return xmlRequest;
            }
            catch (WebException webEx)
            {
                var responseString = webEx.Message;

                // Response is null when no HTTP answer was received, such as on a connection
                // failure; then only the message is kept.
                if (webEx.Response != null)
                {
                    using (var reader = new System.IO.StreamReader(webEx.Response.GetResponseStream()))
                    {
                        responseString = reader.ReadToEnd();
                    }
                }
                throw new Exception(responseString);

            }
        }

        /// <summary>
        /// Accepts the server certificate only when the platform reported no SSL policy errors.
        /// </summary>
        private static bool CustomValidation(object sender, X509Certificate cert, X509Chain chain, SslPolicyErrors error)
        {
            return error == SslPolicyErrors.None;
        }
        #region [ 11 Métodos RPS ]


        #region [ METODOS 11 ]
        /// <summary>
        /// Metodo 11
        /// Serviço que consiste no envio de um lote de Rps. Este serviço é assíncrono, assim, o processamento não é 
        /// realizado de forma imediata no momento da transmissão do lote, mas envia para uma fila de processamento e libera o 
        /// servidor para receber novas requisições. Para isto o servidor gera um protocolo para cada lote enviado.
        /// </summary>
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc, int tipoAmbiente)
        {

            // An empty string is returned when the reply holds no <return> element, because
            // RemoveEnvelope then yields an empty document.
            XmlDocument envelope = GeraEnvelope(xmlDoc.InnerXml, "RecepcionarLoteRps", this._servicoNFSe.URLRecepcionarLoteRPS, tipoAmbiente);

            XmlDocument xmlRetorno = TransmitirNFSe(envelope, this._servicoNFSe.URLRecepcionarLoteRPS);
            xmlRetorno = RemoveEnvelope(xmlRetorno);
            return xmlRetorno.InnerXml;
        }
        #endregion
        /// <summary>
        /// Metodo 2
        /// Serviço de consulta de situação de processamento de lote de Rps
        /// </summary>
        internal string ConsultarSituacaoLoteRpsEnvio(XmlDocument xmlDoc, int tipoAmbiente)
        {
            XmlDocument envelope = GeraEnvelope(xmlDoc.InnerXml, "ConsultarSituacaoLoteRps", this._servicoNFSe.URLRecepcionarLoteRPS, tipoAmbiente);
            XmlDocument xmlRetorno = TransmitirNFSe(envelope, this._servicoNFSe.URLRecepcionarLoteRPS);
            xmlRetorno = RemoveEnvelope(xmlRetorno);
            return xmlRetorno.InnerXml;
        }

        /// <summary>
        /// Metodo 3
        /// Serviço consulta as NF-e geradas a partir de um Rps enviado.
        /// </summary>
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc, int tipoAmbiente)
        {
            XmlDocument envelope = GeraEnvelope(xmlDoc.InnerXml, "ConsultarNfsePorRps", this._servicoNFSe.URLRecepcionarLoteRPS, tipoAmbiente);
            XmlDocument xmlRetorno = TransmitirNFSe(envelope, this._servicoNFSe.URLRecepcionarLoteRPS);
            xmlRetorno = RemoveEnvelope(xmlRetorno);
            return xmlRetorno.InnerXml;
        }

        /// <summary>
        /// Metodo 4
        /// Serviço que consulta as NF-e recebidas em um lote enviado.
        /// </summary>
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc, int tipoAmbiente)
        {
            XmlDocument envelope = GeraEnvelope(xmlDoc.InnerXml, "ConsultarLoteRps", this._servicoNFSe.URLRecepcionarLoteRPS, tipoAmbiente);
            XmlDocument xmlRetorno = TransmitirNFSe(envelope, this._servicoNFSe.URLRecepcionarLoteRPS);
            xmlRetorno = RemoveEnvelope(xmlRetorno);
            return xmlRetorno.InnerXml;
        }

        /// <summary>
        /// Método 8
        /// Serviço que consiste no cancelamento de uma NFSe.
        /// </summary>
        internal string Cancelar(XmlDocument xmlDoc, int tipoAmbiente)
        {
            XmlDocument envelope = GeraEnvelope(xmlDoc.InnerXml, "CancelarNfse", this._servicoNFSe.URLRecepcionarLoteRPS, tipoAmbiente);
            XmlDocument xmlRetorno = TransmitirNFSe(envelope, this._servicoNFSe.URLRecepcionarLoteRPS);
            xmlRetorno = RemoveEnvelope(xmlRetorno);
            return xmlRetorno.InnerXml;
        }
        #endregion
    }
}
