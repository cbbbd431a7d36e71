/*
 * Builds the SOAP envelope as a string around the batch's root element, posts it as UTF-8 to the
 * given URL, and loads the whole reply into an XmlDocument. It then looks up the SOAP 1.2 Body and
 * returns it, falling back to the reply's root element.
 */
using System.IO;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;

namespace Jalritor.Integracoes.GuiaRecolhimento.GNRE
{
    /// <summary>
    /// Sends a batch to the portal's reception service in a SOAP 1.2 envelope (header with the
    /// layout version) over TLS 1.2 with the company's certificate, and returns the reply's body.
    /// </summary>
    internal class Transmissao
    {
        private const string NamespaceServico = "http://www.gnre.pe.gov.br/webservice/GnreLoteRecepcao";

        internal XmlNode Transmitir(XmlDocument lote, string url, X509Certificate2 certificado)
        {
            // This static setting replaces the protocol list for every later connection in the
            // process, not just this request.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            string envelope =
                "<soap12:Envelope xmlns:soap12=\"http://www.w3.org/2003/05/soap-envelope\">" +
                "<soap12:Header><gnreCabecMsg xmlns=\"" + NamespaceServico + "\"><versaoDados>2.00</versaoDados></gnreCabecMsg></soap12:Header>" +
                "<soap12:Body><gnreDadosMsg xmlns=\"" + NamespaceServico + "\">" + lote.DocumentElement.OuterXml + "</gnreDadosMsg></soap12:Body>" +
                "</soap12:Envelope>";
            // ContentLength must count bytes, not characters; accented names in the batch take
            // more than one UTF-8 byte each.
            byte[] bytes = Encoding.UTF8.GetBytes(envelope);

            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(url);
            request.Method = "POST";
            request.ContentType = "application/soap+xml; charset=utf-8; action=\"" + NamespaceServico + "/processar\"";
            request.ContentLength = bytes.Length;
            // When certificado is null, the request is sent without a client certificate.
            if (certificado != null)
                request.ClientCertificates.Add(certificado);

            using (Stream stream = request.GetRequestStream())
                stream.Write(bytes, 0, bytes.Length);

            var retorno = new XmlDocument();
            // GetResponse throws a WebException on an HTTP error status, so such a reply is never
            // parsed here.
            using (WebResponse response = request.GetResponse())
            using (var reader = new StreamReader(response.GetResponseStream()))
                retorno.LoadXml(reader.ReadToEnd());

            // XmlNodeList returns null for an index with no match, which lets the ?? fallback
            // apply.
            XmlNode body = retorno.GetElementsByTagName("Body", "http://www.w3.org/2003/05/soap-envelope")[0];
            return body ?? retorno.DocumentElement;
        }
    }
}
