using System;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Web.Services.Protocols;
using System.Xml;

namespace Jalritor.NFS_e.Coplan_2_02
{
    /// <summary>
    /// Wraps the ABRASF 2.02 XML in the service's SOAP envelope, posts it with the issuer's client
    /// certificate and unwraps the reply.
    /// </summary>
    class Transmissao
    {
        #region Construtor
        private X509Certificate2 _certificado;
        private Entidade.SIS_ServicoNFSe _servicoNFSe;
        /// <summary>
        /// Construtor para envio de NFSe
        /// </summary>
        /// <param name="servicoNFSe">Objeto com informações da configuração da prefeitura selecionada.</param>
        /// <param name="certificado">Certificado a ser utilizado na transmissão da NFSe. Certificado da Emissora</param>
        internal Transmissao(Entidade.SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }
        #endregion

        #region Metodos

        /// <summary>
        /// Descriptions are used both in the body element name and in the SOAPAction header, so
        /// they must match the service's operation names.
        /// </summary>
        public enum Metodos
        {
            [System.ComponentModel.Description("RECEPCIONARLOTERPSSINCRONO")]
            RECEPCIONARLOTERPSSINCRONO = 1,
            [System.ComponentModel.Description("CONSULTARNFSEPORRPS")]
            CONSULTARNFSEPORRPS = 2,
            [System.ComponentModel.Description("CONSULTARLOTERPS")]
            CONSULTARLOTERPS = 3,
            [System.ComponentModel.Description("CANCELARNFSE")]
            CANCELARNFSE = 4
        }

        static XmlDocument GeraEnvelope(string xml, Metodos metodo)
        {
            string Xml_Cabecalho = string.Empty;
            var metodoDescricao = Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(metodo, true).ToUpper();

            // The trib and trib1 prefixes must match the namespaces the service expects, since it
            // uses them to resolve the body elements.
            Xml_Cabecalho = "<soapenv:Envelope xmlns:soapenv=\"http://schemas.xmlsoap.org/soap/envelope/\" xmlns:trib=\"Tributario\" xmlns:trib1=\"TributarioGx16New_PRODUCAO_BKP_KEY\" > ";
            Xml_Cabecalho += "<soapenv:Header/>";
            Xml_Cabecalho += "<soapenv:Body>";
            Xml_Cabecalho += "<trib:nfse_web_service." + metodoDescricao + ">";

            switch (metodo)
            {
                case Metodos.RECEPCIONARLOTERPSSINCRONO:
                    Xml_Cabecalho += "<trib:Recepcionarloterpssincronorequest>";
                    break;
                case Metodos.CONSULTARNFSEPORRPS:
                    Xml_Cabecalho += "<trib:Consultarnfseporrpsrequest>";
                    break;
                case Metodos.CONSULTARLOTERPS:
                    Xml_Cabecalho += "<trib:Consultarloterpsrequest>";
                    break;
                case Metodos.CANCELARNFSE:
                    Xml_Cabecalho += "<trib:Cancelarnfserequest>";
                    break;
                default:
                    break;
            }

            Xml_Cabecalho += "<trib1:nfseCabecMsg>";
            // The header and the data are sent as CDATA text, not as child XML. A payload that
            // contains "]]>" would break the envelope.
            Xml_Cabecalho += "<![CDATA[";
            Xml_Cabecalho += "<cabecalho xmlns=\"http://www.abrasf.org.br/nfse.xsd\" versao=\"2.02\"><versaoDados>2.02</versaoDados></cabecalho>";
            Xml_Cabecalho += "]]>";
            Xml_Cabecalho += "</trib1:nfseCabecMsg>";
            Xml_Cabecalho += "<trib1:nfseDadosMsg>";
            Xml_Cabecalho += "<![CDATA[";
            Xml_Cabecalho += xml;
            Xml_Cabecalho += "]]>";
            Xml_Cabecalho += "</trib1:nfseDadosMsg>";
            switch (metodo)
            {
                case Metodos.RECEPCIONARLOTERPSSINCRONO:
                    Xml_Cabecalho += "</trib:Recepcionarloterpssincronorequest>";
                    break;
                case Metodos.CONSULTARNFSEPORRPS:
                    Xml_Cabecalho += "</trib:Consultarnfseporrpsrequest>";
                    break;
                case Metodos.CONSULTARLOTERPS:
                    Xml_Cabecalho += "</trib:Consultarloterpsrequest>";
                    break;
                case Metodos.CANCELARNFSE:
                    Xml_Cabecalho += "</trib:Cancelarnfserequest>";
                    break;
                default:
                    break;
            }
            Xml_Cabecalho += "</trib:nfse_web_service." + metodoDescricao + ">";
            Xml_Cabecalho += "</soapenv:Body>";
            Xml_Cabecalho += "</soapenv:Envelope>";
            XmlDocument schema = new XmlDocument();

            // Parsing the built string checks it is well-formed; an unknown Metodos value would
            // leave the request wrapper out.
            schema.LoadXml(Xml_Cabecalho);

            return schema;
        }

        /// <summary>
        /// Envia o XML do corpo da mensagem para ser transmitido, retorna o XML de retorno do WebService
        /// </summary>
        /// <param name="xmlDoc">Documento contento o XML do corpo da mensagem</param>
        /// <returns>Retorna o XML de resposta do serviço.</returns>
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {

            XmlDocument soapEnvelopeXml = GeraEnvelope(xmlDoc.InnerXml, Metodos.RECEPCIONARLOTERPSSINCRONO);

            //Realiza a Transmissão com o serviço.
            XmlDocument retornoXml = TransmitirNFSe(soapEnvelopeXml, _certificado, _servicoNFSe.URLRecepcionarLoteRPS, Metodos.RECEPCIONARLOTERPSSINCRONO);

            //Processa o retorno do XML

            #region Processa Retorno
            XmlDocument xmlRetorno = RemoveEnvelope(retornoXml);

            return xmlRetorno.InnerXml;

            #endregion
        }

        /// <summary>
        /// Envia o XML do corpo da mensagem para ser transmitido, retorna o XML de retorno do WebService
        /// </summary>
        /// <param name="xmlDoc">Documento contento o XML do corpo da mensagem</param>
        /// <returns>Retorna o XML de resposta do serviço.</returns>
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
        {

            XmlDocument soapEnvelopeXml = GeraEnvelope(xmlDoc.InnerXml, Metodos.CONSULTARLOTERPS);

            //Realiza a Transmissão com o serviço.
            XmlDocument retornoXml = TransmitirNFSe(soapEnvelopeXml, _certificado, _servicoNFSe.URLConsultarLoteRPS, Metodos.CONSULTARLOTERPS);

            //Processa o retorno do XML

            #region Processa Retorno
            XmlDocument xmlRetorno = RemoveEnvelope(retornoXml);

            return xmlRetorno.InnerXml;

            #endregion
        }

        /// <summary>
        /// Envia o XML do corpo da mensagem para ser transmitido, retorna o XML de retorno do WebService
        /// </summary>
        /// <param name="xmlDoc">Documento contento o XML do corpo da mensagem</param>
        /// <returns>Retorna o XML de resposta do serviço.</returns>
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
        {

            XmlDocument soapEnvelopeXml = GeraEnvelope(xmlDoc.InnerXml, Metodos.CONSULTARNFSEPORRPS);

            //Realiza a Transmissão com o serviço.
            XmlDocument retornoXml = TransmitirNFSe(soapEnvelopeXml, _certificado, _servicoNFSe.URLConsultarNfsePorRPS, Metodos.CONSULTARNFSEPORRPS);

            //Processa o retorno do XML

            #region Processa Retorno
            XmlDocument xmlRetorno = RemoveEnvelope(retornoXml);

            return xmlRetorno.InnerXml;

            #endregion
        }

        /// <summary>
        /// Envia o XML do corpo da mensagem para ser transmitido, retorna o XML de retorno do WebService
        /// </summary>
        /// <param name="xmlDoc">Documento contento o XML do corpo da mensagem</param>
        /// <returns>Retorna o XML de resposta do serviço.</returns>
        internal string Cancelar(XmlDocument xmlDoc)
        {
            XmlDocument soapEnvelopeXml = GeraEnvelope(xmlDoc.InnerXml, Metodos.CANCELARNFSE);
            //Realiza a Transmissão com o serviço.
            XmlDocument retornoXml = TransmitirNFSe(soapEnvelopeXml, _certificado, _servicoNFSe.URLConsultarNfsePorRPS, Metodos.CANCELARNFSE);
            XmlDocument xmlRetorno = RemoveEnvelope(retornoXml);
            return (xmlRetorno.InnerXml);
        }

        public XmlDocument TransmitirNFSe(XmlDocument xmlDoc, X509Certificate2 certificado, string url, Metodos metodo)
        {
            try
            {
                //Transmite pelo NET
                var strMetodo = Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(metodo, true);
                // Overwrites the process-wide protocol setting, which affects every other
                // connection in the process.
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
                // Adds the handler again on every call, so the static delegate list grows by one
                // entry per transmission.
                System.Net.ServicePointManager.ServerCertificateValidationCallback += CustomValidation;
                HttpWebRequest requisicao = (HttpWebRequest)WebRequest.Create(url);
                //Transmissão
                requisicao.Method = "POST";
                // -1 disables the timeout, so a service that never answers blocks the caller
                // indefinitely.
                requisicao.Timeout = -1;
                requisicao.ContentType = "text/xml; charset=utf-8";
                // The body is encoded as UTF-8 to match the charset the header
                // declares. ContentLength must equal the byte count sent.
                Byte[] bytes = System.Text.Encoding.UTF8.GetBytes(xmlDoc.InnerXml);
                requisicao.ContentLength = bytes.Length;

                //Certificado.
                requisicao.ClientCertificates.Add(certificado);

                //cabeçalho da requisição.
                requisicao.Headers.Add("SOAPAction", "Tributarioaction/ANFSE_WEB_SERVICE." + strMetodo);

                //Envia o XML em SOAP para serviço.

                Stream data = requisicao.GetRequestStream();
                data.Write(bytes, 0, bytes.Length);
                data.Flush();
                data.Close();

                // Resposta do serviço será lida aqui.
                WebResponse resposta = requisicao.GetResponse();

                StreamReader stReader = new StreamReader(resposta.GetResponseStream());

                string textoResposta = stReader.ReadToEnd();
                // Fecha o Stream de resposta.
                resposta.Close();
                stReader.Close();

                // Converte o XML recebido da em um objeto SOAP.
                XmlDocument xmlSOAPRetorno = new XmlDocument();
                xmlSOAPRetorno.LoadXml(textoResposta);

                return xmlSOAPRetorno;
            }
            catch (WebException ex)
            {
                // Error replies, such as SOAP faults, are read from the response body when one
                // exists, and rethrown as a plain Exception whose message is that text.
                string strRetorno = ex.Message;

                if (ex.Response != null)
                    using (var resposta = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        // processar o conteúdo da resposta e fazer algo.
                        strRetorno = resposta.ReadToEnd();
                    }

                throw new Exception(strRetorno);
            }
        }
        /// <summary>
        /// Accepts the server certificate only when there are no SSL policy errors, the same rule
        /// as the default validation.
        /// </summary>
        private static bool CustomValidation(Object sender, X509Certificate cert, X509Chain chain, System.Net.Security.SslPolicyErrors error)
        {
            return error == System.Net.Security.SslPolicyErrors.None;
        }

        /// <summary>
        /// Extracts the inner XML carried as text in outputXML. If that element is absent, an empty
        /// document is returned and its InnerXml is an empty string.
        /// </summary>
        private static XmlDocument RemoveEnvelope(XmlDocument xmlDoc)
        {
            XmlDocument XmlRetorno = new XmlDocument();

            if (xmlDoc.GetElementsByTagName("outputXML").Count > 0)
            {
                try
                {
                    XmlRetorno.LoadXml(xmlDoc.GetElementsByTagName("outputXML")[0].InnerText);
                }
                catch (Exception)
                {
                    // Text that is not valid XML is passed on as the exception message, since it
                    // usually holds the service's error text.
                    throw new NFSeCustomException(xmlDoc.GetElementsByTagName("outputXML")[0].InnerText);
                }

            }

            return XmlRetorno;
        }
        #endregion
    }
}
