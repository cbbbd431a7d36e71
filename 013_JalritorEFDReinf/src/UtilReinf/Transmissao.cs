using Jalritor.EFDReinf.Entidade;
using System;
using Jalritor.Util;
using System.IO;
using System.Net;
using System.Xml;
using Jalritor.Util.API;
using System.Text;
using System.Security.Cryptography.X509Certificates;
using Evvavex.Util;

namespace Jalritor.EFDReinf.UtilReinf
{
    /// <summary>
    /// Sends event batches and queries to the service with a client certificate. Every overload
    /// returns the reply as a new XmlDocument.
    /// </summary>
    public class Transmissao
    {
        internal string _urlComunicacao;
        internal string _urlAPI;

        /// <summary>
        /// Construtor
        /// </summary>
        public Transmissao() { }



        /// <summary>
        /// Construtor para funcionar como procurador de transmissão.
        /// </summary>
        /// <param name="urlComunicacao">Url da comunicação com o soap</param>
        /// <param name="urlAPI">Url da API</param>
        public Transmissao(string urlComunicacao, string urlAPI)
        {
            _urlComunicacao = urlComunicacao;
            _urlAPI = urlAPI;
        }         

        /// <summary>
        /// Efetua a transmissão do xml para a Receita
        /// </summary>
        /// <param name="xml">XML a ser transmitido</param>
        /// <param name="certificado">Certificado a ser utilizado na comunicação com o Reinf</param>
        /// <returns>
        /// Retorna xml
        /// </returns>
        public XmlDocument Transmitir(XmlDocument xml, X509Certificate2 certificado, string url)
        {
            // ServicePointManager.SecurityProtocol is process-wide, so this also limits every
            // later connection in the AppDomain to TLS 1.2.
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            //Preparando o serviço
            Jalritor.EFDReinf.wsRecepcaoLoteReinf.RecepcaoLoteReinf servico = new Jalritor.EFDReinf.wsRecepcaoLoteReinf.RecepcaoLoteReinf();
            servico.Url = url;
            servico.ClientCertificates.Add(certificado);
            XmlNode nReturn = servico.ReceberLoteEventos(xml);

            XmlDocument returnXML = new XmlDocument();
            // Copies the returned node into a standalone document, so the caller gets a document
            // rather than a node of the proxy's response.
            returnXML.LoadXml(nReturn.OuterXml);
            return returnXML;
        }

        /// <summary>
        /// Efetua a transmissão do xml para a Receita via proxy
        /// </summary>
        /// <param name="xmlSOAPEnvelope">XML a ser transmitido</param>
        /// <param name="certificado">Certificado a ser utilizado na comunicação com o Reinf</param>
        /// <param name="proxy">Proxy</param>
        /// <returns>
        /// Retorna xml
        /// </returns>
        public XmlDocument Transmitir(XmlDocument xmlSOAPEnvelope, X509Certificate2 certificado, string url, WebProxy proxy)
        {
            try
            {
                System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                // The callback accepts a server certificate only when the default checks reported
                // no policy errors.
                ServicePointManager.ServerCertificateValidationCallback += new System.Net.Security.RemoteCertificateValidationCallback(CustomValidation);

                HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(url);
                httpWebRequest.Method = "POST";
                // -1 is Timeout.Infinite, so the call waits for the service with no time limit.
                httpWebRequest.Timeout = -1;
                // application/soap+xml is the SOAP 1.2 media type. The document is posted exactly
                // as given, so the caller must pass the whole envelope and not just the batch.
                httpWebRequest.ContentType = "application/soap+xml; charset=utf-8";

                byte[] fileToSend = System.Text.Encoding.UTF8.GetBytes(xmlSOAPEnvelope.InnerXml);
                // ContentLength must be set before GetRequestStream, and it counts UTF-8 bytes,
                // not characters.
                httpWebRequest.ContentLength = fileToSend.Length;
                httpWebRequest.ClientCertificates.Add(certificado);
                httpWebRequest.Headers.Add("SOAPAction", "");
                // When proxy is null, the request keeps the default system proxy.
                if (proxy != null)
                {
                    httpWebRequest.Proxy = proxy;
                }

                Stream requestStream = httpWebRequest.GetRequestStream();
                requestStream.Write(fileToSend, 0, fileToSend.Length);
                requestStream.Flush();
                requestStream.Close();

                WebResponse webResponse = httpWebRequest.GetResponse();

                // With no encoding given, the reader detects it from a byte order mark and
                // otherwise decodes as UTF-8.
                StreamReader sr = new StreamReader(webResponse.GetResponseStream());
                string result = sr.ReadToEnd();

                webResponse.Close();
                sr.Close();

                XmlDocument returnXML = new XmlDocument();
                returnXML.LoadXml(result);

                return returnXML;
            }
            catch (WebException ex)
            {
                // Callers get a plain Exception carrying only the WebException's message. Other
                // exceptions pass through unwrapped.
                String message = ex.Message;
                throw new Exception(message);
            }
        }

        private static bool CustomValidation(Object sender, X509Certificate cert, X509Chain chain, System.Net.Security.SslPolicyErrors error)
        {
            return error == System.Net.Security.SslPolicyErrors.None;
        }

        /// <summary>
        /// Faz a validação e consulta de fechamento de mês para a Reinf
        /// </summary>
        /// <param name="reinf">Reinf</param>
        /// <param name="certificado">certificado a ser utilizado na comunicação com a Reinf</param>
        /// <returns>
        /// Retorna o xml com a resposta da receita
        /// </returns>
        public XmlDocument ConsultarFechamento(Reinf reinf, X509Certificate2 certificado, string url)
        {
            //Preparando o serviço
            Jalritor.EFDReinf.wsConsultaReinf.ConsultasReinf servico = new Jalritor.EFDReinf.wsConsultaReinf.ConsultasReinf();
            servico.Url = url;
            servico.ClientCertificates.Add(certificado);
            XmlNode nReturn = servico.ConsultaResultadoFechamento2099(ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao), reinf.Contribuinte_nrInscricao, reinf.evtConsultaFechamento.NumeroProtocolo);

            XmlDocument returnXML = new XmlDocument();
            returnXML.LoadXml(nReturn.OuterXml);
            return returnXML;
        }


        /// <summary>
        /// Efetua a transmissão do xml para a Receita com URL para Produção Restrita
        /// </summary>
        /// <param name="xml">XML a ser transmitido</param>
        /// <param name="certificado">Certificado a ser utilizado na comunicação com o Reinf</param>
        /// <param name="urlBase">URL da base</param>
        /// <param name="urlApi">URL da API</param>
        /// <returns>
        /// Retorna xml
        /// </returns>      
        public XmlDocument Transmitir(XmlDocument xml, X509Certificate2 certificado, string urlBase, string urlApi)
        {
            XmlDocument docReturn = new XmlDocument();

            try
            {
                System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                // The two parts are joined with no separator, so "base/" + "lote" gives
                // "base/lote". Exactly one side must carry the slash.
                string urlComunicacao = urlBase + urlApi;

                ComunicacaoSOAP comunicacaoSOAP = new ComunicacaoSOAP(urlComunicacao, null);

                docReturn = comunicacaoSOAP.asCertificate(certificado).Comunicar(xml);
            }
            catch (Exception err)
            {
                try
                {
                    // The error message is treated as the reply: if it is well-formed XML, it is
                    // returned as a normal result; otherwise the original error is thrown,
                    // wrapped with its message.
                    docReturn.LoadXml(err.Message.ToString());
                }
                catch (Exception)
                {
                    throw new Exception(err.Message, err);
                }
            }

            return docReturn;
        }

        /// <summary>
        /// Efetua a transmissão do xml para a Receita com URL para Produção Restrita
        /// </summary>
        /// <param name="certificado">Certificado a ser utilizado na comunicação com o Reinf</param>
        /// <param name="urlBase">URL da base</param>
        /// <param name="urlApi">URL da API</param>
        /// <returns>Retorna XML</returns>
        public XmlDocument Transmitir(X509Certificate2 certificado, string urlBase, string urlApi)
        {
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            // No document is sent, so everything that selects the resource has to be in urlBase
            // and urlApi.
            string returnResult = new Comunicacao(urlBase, urlApi, "").asCertificado(certificado).GetAsync();
            XmlDocument returnXML = new XmlDocument();
            returnXML.LoadXml(returnResult);

            return returnXML;
        }


        /// <summary>
        /// Efetua a transmissão do xml para a Receita para verificar se um protocolo de transmissão
        /// foi gerado para o lote e está disponível para consulta de sua situação.
        /// </summary>
        /// <param name="certificado">certificado a ser utilizado na comunicação com a Reinf</param>
        /// <param name="urlBase">URL da base</param>
        /// <param name="urlApi">URL da API</param>
        /// <returns>
        /// Retorna o xml com a resposta da receita
        /// </returns>
        public XmlDocument ConsultarProtocoloLote(X509Certificate2 certificado, string urlBase, string urlApi)
        {
            // The lot whose protocol is checked must be identified within urlBase or urlApi, since
            // nothing else is passed.
            return Transmitir(certificado, urlBase, urlApi);
        }
    }
}
