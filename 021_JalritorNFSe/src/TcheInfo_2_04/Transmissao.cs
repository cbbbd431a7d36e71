/*
 * Sends NFS-e requests to the municipal web service over SOAP and returns the unwrapped reply.
 * Each public entry point builds the same header from the note's issuer data, then calls
 * TransmitirNFSe with its own URL and operation name. TransmitirNFSe wraps the payload with
 * GeraEnvelope, POSTs it, and strips the SOAP wrapper from the reply with RemoveEnvelope. The
 * certificate and service settings are fixed per instance by the constructor.
 */
using System.IO;
using System.Net;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Web;
using System.Xml;
using Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e.TcheInfo_2_04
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
        /// The header and the payload are HTML-encoded before being placed in the envelope, so they
        /// travel as escaped text inside Nfsecabecmsg and Nfsedadosmsg rather than as child
        /// elements.
        /// </summary>
        private static XmlDocument GeraEnvelope(string metodo, string cabecalho, XmlDocument xmlDados)
        {
            string xmlEnvelopado = string.Empty;
            xmlEnvelopado += "<soapenv:Envelope xmlns:soapenv=\"http://schemas.xmlsoap.org/soap/envelope/\" xmlns:nfse=\"http://www.abrasf.org.br/nfse.xsd\">";
            xmlEnvelopado += "    <soapenv:Header/>";
            xmlEnvelopado += "    <soapenv:Body>";
            // The operation name becomes part of the element name, for example CONSULTARNFSERPS
            // gives NfseWebService.CONSULTARNFSERPS.
            xmlEnvelopado += "        <nfse:NfseWebService." + metodo + ">";
            xmlEnvelopado += "            <nfse:Nfsecabecmsg></nfse:Nfsecabecmsg>";
            xmlEnvelopado += "            <nfse:Nfsedadosmsg></nfse:Nfsedadosmsg>";
            xmlEnvelopado += "        </nfse:NfseWebService." + metodo + ">";
            xmlEnvelopado += "    </soapenv:Body>";
            xmlEnvelopado += "</soapenv:Envelope>";

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xmlEnvelopado);

            if (xmlDoc.GetElementsByTagName("nfse:Nfsecabecmsg").Count > 0)
            {
                XmlNode cabecalhoNFSe = xmlDoc.GetElementsByTagName("nfse:Nfsecabecmsg")[0];
                cabecalhoNFSe.InnerXml = HttpUtility.HtmlEncode(cabecalho);
            }

            if (xmlDoc.GetElementsByTagName("nfse:Nfsedadosmsg").Count > 0)
            {
                XmlNode xmlDadosNFSe = xmlDoc.GetElementsByTagName("nfse:Nfsedadosmsg")[0];
                xmlDadosNFSe.InnerXml = HttpUtility.HtmlEncode(xmlDados.InnerXml);
            }

            return xmlDoc;
        }

        /// <summary>
        /// Decodes the escaped text in the first Outputxml element and parses it as the real reply;
        /// without that element, an empty document is returned.
        /// </summary>
        private static XmlDocument RemoveEnvelope(XmlDocument xml)
        {
            XmlDocument xmlRetorno = new XmlDocument();

            if (xml.GetElementsByTagName("Outputxml").Count > 0)
                xmlRetorno.LoadXml(HttpUtility.HtmlDecode(xml.GetElementsByTagName("Outputxml")[0].InnerXml));

            return xmlRetorno;
        }

        #region Controle de Transmissão

        /// <summary>
        /// Método genérico de tramissão do XML para o servidor
        /// </summary>
        private XmlDocument TransmitirNFSe(string cabecalho, XmlDocument xml, string url, string metodo)
        {
            //Chama método para encapsular XML em formato SOAP
            xml = GeraEnvelope(metodo, cabecalho, xml);

            try
            {
                // The process-wide settings are changed before the request is created, so the
                // connection uses TLS 1.2 and runs the certificate callback.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                ServicePointManager.ServerCertificateValidationCallback += CustomValidation;

                //Cria requisição HTTP
                HttpWebRequest request = (HttpWebRequest)WebRequest.Create(url);


                //Define método
                request.Method = "POST";

                // A value of -1 is Timeout.Infinite, so the call waits for the server however long
                // it takes.
                request.Timeout = -1;

                request.ContentType = "text/xml; charset=utf-8";

                // UTF-8 encoding matches the declared charset and keeps accented characters,
                // which InnerXml holds as raw text once the entities are parsed, and
                // ContentLength must be the byte count.
                byte[] requestBytes = Encoding.UTF8.GetBytes(xml.InnerXml);

                request.ContentLength = requestBytes.Length;

                Stream requestStream = request.GetRequestStream();
                requestStream.Write(requestBytes, 0, requestBytes.Length);
                requestStream.Flush();
                requestStream.Close();

                // Any reply that is not a success status raises a WebException here, which is
                // handled below.
                WebResponse response = request.GetResponse();
                StreamReader sr = new StreamReader(response.GetResponseStream());
                string xmlRetorno = sr.ReadToEnd();

                response.Close();
                sr.Close();

                XmlDocument xmlDocRetorno = new XmlDocument();
                xmlDocRetorno.LoadXml(xmlRetorno);

                xmlDocRetorno = RemoveEnvelope(xmlDocRetorno);

                return xmlDocRetorno;
            }
            catch (WebException ex)
            {
                string strErro = ex.Message;

                // When the server sent a body along with the error, that body replaces the
                // exception message, so callers see the service's own error text.
                if (ex.Response != null)
                {
                    using (var stream = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        strErro = stream.ReadToEnd();
                    }
                }
                throw new System.Exception(strErro);
            }
        }
        #endregion

        /// <summary>
        /// Accepts the server certificate only when the TLS policy check found no errors.
        /// </summary>
        private static bool CustomValidation(object sender,
                                             X509Certificate cert,
                                             X509Chain chain,
                                             SslPolicyErrors error)
        {
            return error == SslPolicyErrors.None;
        }

        /// <summary>
        /// The header declares layout version 2.04 along with the issuer's document and token. The
        /// municipal IBGE code is sent only when tipopAmbiente is 1, and any other value sends the
        /// fixed code.
        /// </summary>
        private string GeraCabecalho(CAD_NFSe nfse)
        {
            string cabecalho = string.Empty;
            cabecalho = "<cabecalho versao=\"1.00\" xmlns=\"http://www.abrasf.org.br/nfse.xsd\">";
            cabecalho += "<versaoDados>2.04</versaoDados>";

            if (nfse.tipopAmbiente == 1)
                cabecalho += "<CodigoIBGE>" + nfse.Emi_Cod_MunicipioIBGE.ToString() + "</CodigoIBGE>";
            else
                cabecalho += "<CodigoIBGE>9999999</CodigoIBGE>";

            cabecalho += "<CpfCnpj>" + nfse.Emi_CPF_CNPJ + "</CpfCnpj>";
            cabecalho += "<Token>" + nfse.TokenNFSeEmpresa + "</Token>";
            cabecalho += "</cabecalho>";

            return cabecalho;
        }

        /// <summary>
        /// Submits an RPS for issuance and returns the unwrapped reply as a string.
        /// </summary>
        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc, CAD_NFSe nfse)
        {
            string cabecalho = GeraCabecalho(nfse);

            xmlDoc = TransmitirNFSe(cabecalho, xmlDoc, _servicoNFSe.URLRecepcionarLoteRPS, "GERARNFSE");

            return xmlDoc.InnerXml;
        }

        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc, CAD_NFSe nfse)
        {
            string cabecalho = GeraCabecalho(nfse);

            xmlDoc = TransmitirNFSe(cabecalho, xmlDoc, _servicoNFSe.URLConsultarNfsePorRPS, "CONSULTARNFSERPS");

            return xmlDoc.InnerXml;
        }

        /// <summary>
        /// Uses the same header and transport as the other calls, with the cancellation URL and
        /// operation name.
        /// </summary>
        internal string Cancelar(XmlDocument xmlDoc, CAD_NFSe nfse)
        {
            string cabecalho = GeraCabecalho(nfse);

            xmlDoc = TransmitirNFSe(cabecalho, xmlDoc, _servicoNFSe.URLCancelarNfse, "CANCELARNFSE");

            return xmlDoc.InnerXml;
        }
    }
}
