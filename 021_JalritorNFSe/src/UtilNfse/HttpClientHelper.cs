using System;
using System.IO;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Evvavex.Serialization.Xml;

namespace Jalritor.NFS_e.UtilNfse
{
    public class HttpClientHelper
    {
        private X509Certificate2 _certificado;
        private string _url = "";
        private string _method = "POST";
        private string _contentType = "text/xml;charset=utf-8";

        /// <summary>
        /// Define a URL de acesso dos webservices.
        /// </summary>
        /// <param name="url"></param>
        public HttpClientHelper(string url) //Desabilita construtor padrão.
        {
            this._url = url;
        }

        /// <summary>
        /// Inicializa as configurações padrões.
        /// </summary>
        /// <param name="url"></param>
        /// <returns></returns>
        public static HttpClientHelper CriarRequest(string url) => new HttpClientHelper(url);

        /// <summary>
        /// Default = POST
        /// </summary>
        /// <param name="method"></param>
        /// <returns></returns>
        public HttpClientHelper DefinirChamada(string method)
        {
            this._method = method;
            return this;
        }

        /// <summary>
        /// Default = "text/xml;charset=utf-8"
        /// </summary>
        /// <param name="contentType"></param>
        /// <returns></returns>
        public HttpClientHelper DefinirContentType(string contentType)
        {
            this._contentType = contentType;
            return this;
        }

        /// <summary>
        /// Define o certificado digital para envio das requisições segmentadas.
        /// </summary>
        /// <param name="certificado"></param>
        /// <returns></returns>
        public HttpClientHelper DefinirCertificadoDigital(X509Certificate2 certificado)
        {
            _certificado = certificado;
            return this;
        }

        /// <summary>
        /// Envia um pacote SOAP para ser processado na prefeitura.
        /// </summary>
        /// <typeparam name="TOut">Nome da tag que será desserializado o conteudo.</typeparam>
        /// <typeparam name="TInp">Nome do tipo da classe que será serializada.</typeparam>
        /// <param name="classeEnvioPrefeitura"></param>
        /// <param name="gerarEnvelope"> <![CDATA[(xml) => {  return xmlAssinadoEmEnvelope; } ]]> </param>
        /// <returns></returns>
        public TOut Enviar<TOut, TInp>(TInp classeEnvioPrefeitura, Func<XmlDocument, XmlDocument> gerarEnvelope = null)
            where TOut : class
            where TInp : class
        {
            // Serialization runs before the optional envelope callback, so any signing or wrapping
            // sees the plain serialized request.
            XmlDocument xmlEnviar = XmlHelper.Serialize(classeEnvioPrefeitura);

            if (gerarEnvelope != null)
                xmlEnviar = gerarEnvelope(xmlEnviar);

            var textoRetorno = Enviar(this._url, xmlEnviar);
            var resultadoXmlDoc = XMLHelper.CarregarXmlMemoria(textoRetorno);
            // The answer tag is looked up by the local name of TOut, ignoring namespaces and the
            // surrounding envelope. If it is absent, an empty string is deserialized and the
            // method returns null.
            var xmlResultado = XMLHelper.BuscaTag(resultadoXmlDoc, typeof(TOut).Name);

            xmlResultado = AjustaRetorno.SubstituiCaracteresEspeciaisHTML(xmlResultado);
            xmlResultado = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlResultado);
            // Only these two exact declaration forms are stripped. Any other spelling stays in the
            // text handed to the deserializer.
            xmlResultado = xmlResultado.Replace("<?xml version=\"1.0\"?>", "");
            xmlResultado = xmlResultado.Replace("<?xml version=\"1.0\" encoding=\"ISO-8859-1\"?>", "");

            if (XMLHelper.TryDeserializeXml(xmlResultado, out TOut classeSerializada))
            {
                return classeSerializada;
            }
            return default(TOut);
        }

        private string Enviar(string url, XmlDocument xmlEnvioPrefeitura)
        {
            // This sets the protocol for the whole process, replacing every other enabled
            // protocol, not just this request.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            HttpWebRequest myReq = (HttpWebRequest)WebRequest.Create(url);
            myReq.Method = this._method;
            myReq.ContentType = this._contentType;

            if (_certificado != null)
                myReq.ClientCertificates.Add(_certificado);

            // The body is encoded as UTF-8. ContentLength
            // must equal this byte count.
            byte[] postBytes = System.Text.Encoding.UTF8.GetBytes(xmlEnvioPrefeitura.OuterXml);
            myReq.ContentLength = postBytes.Length;
            using (Stream requestStream = myReq.GetRequestStream())
            {
                requestStream.Write(postBytes, 0, postBytes.Length);
            }
            string retorno = string.Empty;
            // HTTP error statuses surface as exceptions from GetResponse and are not caught here.
            using (WebResponse resp = myReq.GetResponse())
            using (StreamReader sr = new StreamReader(resp.GetResponseStream()))
            {
                retorno = sr.ReadToEnd();
            }
            return retorno;
        }
    }
}
