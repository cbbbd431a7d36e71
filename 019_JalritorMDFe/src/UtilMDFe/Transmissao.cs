namespace Jalritor.MDF_e.UtilMDFe
{
    using System.Net.Security;
    using System.Net;
    using System.Security.Cryptography.X509Certificates;
    using System.Xml;
    using System;
    using System.Text;
    using System.IO;


    /// <summary>
    /// Classe Transmissao contem os métodos de transmissão
    /// </summary>
    public class Transmissao
    {
        /// <summary>
        /// Método autalizado apartir do manual 5.00
        /// </summary>
        /// <param name="xmlSOAPEnvelope"></param>
        /// <param name="url"></param>
        /// <returns></returns>
        public XmlDocument TransmitirMDFe(XmlDocument xmlSOAPEnvelope, X509Certificate2 certificado, string url, WebProxy proxy = null)
        {
            //Força utilizar protocolo de segurança TLS 1.2
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            // ServicePointManager is process-wide, so the TLS 1.2 setting above and this callback
            // also govern every other HTTPS connection made by the process.
            System.Net.ServicePointManager.ServerCertificateValidationCallback += new RemoteCertificateValidationCallback(CustomValidation);

            //Requisição HTTP do Webservice
            HttpWebRequest requestHTTPWebservice = (HttpWebRequest)WebRequest.Create(url);
            //Método post
            requestHTTPWebservice.Method = "POST";
            //Tempo do Time Out
            requestHTTPWebservice.Timeout = -1;
            //ContentType
            requestHTTPWebservice.ContentType = "application/soap+xml; charset=utf-8";
            //Converte o XML para bytes
            var bytesTransmissao = Encoding.UTF8.GetBytes(xmlSOAPEnvelope.InnerXml);
            //Tamanho dos Bytes do XML
            requestHTTPWebservice.ContentLength = bytesTransmissao.Length;
            //Certificado para transmissão
            requestHTTPWebservice.ClientCertificates.Add(certificado);
            //Proxy
            if (proxy != null)
            {
                // Without a proxy argument the request keeps the default system proxy.
                requestHTTPWebservice.Proxy = proxy;
            }
            //Adiciona o XML na requisição Http
            Stream requestStream = requestHTTPWebservice.GetRequestStream();
            //Adiciona os bytes do XML
            requestStream.Write(bytesTransmissao, 0, bytesTransmissao.Length);
            //Libera a requisição
            requestStream.Flush();
            //Fecha a requisição
            requestStream.Close();
            //Efetua requisição e pega a resposta
            string responseWebService;
            using (WebResponse webResponse = requestHTTPWebservice.GetResponse())
            {
                //Stream da resposta
                Stream responseStream = webResponse.GetResponseStream();
                //Lê o Stream da resposta
                StreamReader streamReader = new StreamReader(responseStream);
                //Variável que contem a resposta
                responseWebService = streamReader.ReadToEnd();
            }
            //Instância a classe XmlDocument
            XmlDocument xmlDocumentResult = new XmlDocument();
            //Carrega o XML
            xmlDocumentResult.LoadXml(responseWebService);

            // The response must be well-formed XML or LoadXml throws XmlException. HTTP error
            // statuses already throw WebException at GetResponse.
            return xmlDocumentResult;
        }

        /// <summary>
        /// Valida o certificado do servidor.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="cert"></param>
        /// <param name="chain"></param>
        /// <param name="error"></param>
        /// <returns></returns>
        private static bool CustomValidation(Object sender, X509Certificate cert, X509Chain chain, SslPolicyErrors error)
        {
            // Accepts the server certificate only when no SslPolicyErrors flag is set, so a name
            // mismatch, a broken chain or a missing certificate aborts the request.
            return error == SslPolicyErrors.None;
        }

    }
}
