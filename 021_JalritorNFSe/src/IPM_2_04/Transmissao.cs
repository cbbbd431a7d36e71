/*
 * Sends an XML document to an NFS-e endpoint as a SOAP POST and returns the raw response text. The
 * constructor stores the service configuration, including whether Basic authentication is used.
 * EnviarNFse and ConsultarNFSe each pick a URL from that configuration and pass it to Transmitir,
 * which wraps the payload with GeraEnvelope, sends it as UTF-8 and reads the reply as a single
 * string.
 */
using System.Text;
using System.IO;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using System.Globalization;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.IPM_2_04
{
    class Transmissao
    {
        private X509Certificate2 _certificado;
        private SIS_ServicoNFSe _servicoNFSe;
        /// <summary>
        /// Per instance, so each service keeps its own Basic authentication setting.
        /// </summary>
        private bool _autenticaocaoBasic;

        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            this._certificado = certificado;
            this._servicoNFSe = servicoNFSe;
            _autenticaocaoBasic = servicoNFSe.UtilizarAutenticacaoBasic;
        }


        public string Transmitir(string codigoTOMMunicipioPrestador, XmlDocument docXML, string url)
        {
            HttpWebRequest req = (HttpWebRequest)WebRequest.Create(url);
            req.ContentType = "application/soap+xml; charset=utf-8";
            req.Method = "POST";
            req.KeepAlive = true;
            req.Credentials = CredentialCache.DefaultCredentials;

            // When enabled, the "username:password" pair is Base64-encoded and added as an
            // Authorization header, in addition to the default credentials set above.
            if (_autenticaocaoBasic)
            {
                var credenciais = Evvavex.Cryptography.Base64.Base64Helper.Base64Encode(string.Format("{0}:{1}", _servicoNFSe.Username, _servicoNFSe.Password));
                req.Headers.Add("Authorization", "Basic " + credenciais);
            }

            byte[] bytes;
            // The body is encoded as UTF-8, matching the charset declared in the content type.
            bytes = System.Text.Encoding.UTF8.GetBytes(GeraEnvelope(docXML.InnerXml).InnerXml);
            // ContentLength is the byte count, not the character count, because UTF-8 uses more
            // than one byte for accented characters.
            req.ContentLength = bytes.Length;
            // The whole body is written and the stream closed before the response is requested
            // below.
            Stream os = req.GetRequestStream();
            os.Write(bytes, 0, bytes.Length);
            os.Flush();
            os.Close();
            var cultureInfo = new CultureInfo("pt-BR");

            // The response is decoded with the ANSI code page of the pt-BR culture, a single-byte
            // Windows code page, not the UTF-8 used for the request.
            using (System.IO.StreamReader sr = new StreamReader(req.GetResponse().GetResponseStream(), Encoding.GetEncoding(cultureInfo.TextInfo.ANSICodePage)))
            {
                return sr.ReadToEnd();
            }
        }

        internal string EnviarNFse(string codigoTOMMunicipioPrestador, XmlDocument docXML)
        {
            return Transmitir(codigoTOMMunicipioPrestador, docXML, _servicoNFSe.URLRecepcionarLoteRPS);
        }

        internal string ConsultarNFSe(string codigoTOMMunicipioPrestador, XmlDocument docXML)
        {
            return Transmitir(codigoTOMMunicipioPrestador, docXML, _servicoNFSe.URLConsultarNfse);
        }

        /// <summary>
        /// Builds the envelope by concatenating strings, placing the given XML verbatim inside
        /// soapenv:Body; LoadXml then reparses the result, so malformed input throws XmlException
        /// here, before anything is sent.
        /// </summary>
        private XmlDocument GeraEnvelope(string xml)
        {
            string msgSOAP = string.Empty;

            string url = _servicoNFSe.URLRecepcionarLoteRPS.ToString();

            msgSOAP = "<soapenv:Envelope xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:soapenv=\"http://schemas.xmlsoap.org/soap/envelope/\" xmlns:net=\"net.atende\">";
            msgSOAP += "<soapenv:Header/>";
            msgSOAP += "<soapenv:Body>";
            msgSOAP += xml;
            msgSOAP += "</soapenv:Body>";
            msgSOAP += "</soapenv:Envelope>";

            XmlDocument doc2 = new XmlDocument();
            doc2.LoadXml(msgSOAP);

            return doc2;
        }
    }
}
