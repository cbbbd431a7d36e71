/*
 * Wraps an ABRASF 2.04 request document in a SOAP envelope, posts it over HTTPS with a client
 * certificate and returns the raw response text. Each entry point picks a URL from the
 * SIS_ServicoNFSe settings and a SOAP operation name, then calls Transmitir, which builds the
 * envelope through GeraEnvelope and GeraCabecalho. The two query entry points wait five seconds
 * before sending; batch receipt and cancellation send at once.
 */
using System.Net;
using System.Text;
using System.Security.Cryptography.X509Certificates;
using System.IO;
using System.Xml;
using System.Threading;
using Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e.IssNet_2_04
{
    #region Transmissão

    class Transmissao
    {
        /// <summary>
        /// The certificate is attached to every request as the TLS client certificate.
        /// </summary>
        private X509Certificate2 _certificado;
        private SIS_ServicoNFSe _servicoNFSe;

        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        /// <summary>
        /// The header is fixed text, declaring header version 1.00 and data version 2.04 for every
        /// operation.
        /// </summary>
        private string GeraCabecalho()
        {
            string cabec = string.Empty;
            cabec += "<cabecalho versao=\"1.00\" xmlns=\"http://www.abrasf.org.br/nfse.xsd\">";
            cabec += "    <versaoDados>2.04</versaoDados>";
            cabec += "</cabecalho>";
            return cabec;
        }
        /// <summary>
        /// Names the operation element after metodo in the nfse namespace, puts the header in
        /// nfseCabecMsg and pastes the request's InnerXml as raw markup inside nfseDadosMsg.
        /// </summary>
        private string GeraEnvelope(XmlDocument xml, string metodo)
        {
            string soapEnvelopHeader = string.Empty;
            soapEnvelopHeader += "<soapenv:Envelope xmlns:soapenv=\"http://schemas.xmlsoap.org/soap/envelope/\" xmlns:nfse=\"http://nfse.abrasf.org.br\">";
            soapEnvelopHeader += "    <soapenv:Header/>";
            soapEnvelopHeader += "    <soapenv:Body>";
            soapEnvelopHeader += "        <nfse:" + metodo + ">";
            soapEnvelopHeader += "            <nfseCabecMsg>" + GeraCabecalho() + "</nfseCabecMsg>";
            soapEnvelopHeader += "            <nfseDadosMsg> " + xml.InnerXml + "</nfseDadosMsg>";
            soapEnvelopHeader += "        </nfse:" + metodo + ">";
            soapEnvelopHeader += "    </soapenv:Body>";
            soapEnvelopHeader += "</soapenv:Envelope>";

            XmlDocument soapEnvelopeXml = new XmlDocument();
            // Loading the string checks that it is well-formed, so a bad envelope throws
            // XmlException before any network call. Since PreserveWhitespace is false, the
            // indentation spaces are dropped from the returned text.
            soapEnvelopeXml.LoadXml(soapEnvelopHeader);

            return soapEnvelopeXml.InnerXml;
        }

        internal string Transmitir(XmlDocument xmlDoc, string url, string metodo)
        {
            //TLS 1.2
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(url);
            request.Method = "POST";
            request.ContentType = "application/xml;charset=utf-8";
            request.ClientCertificates.Add(_certificado);
            request.UserAgent = "Mozilla/4.0 (compatible; ERP360 2023.03.07.18.01.49.31218 ; ADVPL WSDL Client 1.120703)";
            // The envelope is UTF-8 encoded, matching the charset declared in the header.
            byte[] bytes = Encoding.UTF8.GetBytes(GeraEnvelope(xmlDoc, metodo));
            // ContentLength is the byte count, not the character count: a "ç" in the envelope
            // counts as two.
            request.ContentLength = bytes.Length;

            using (System.IO.Stream requestStream = request.GetRequestStream())
            {
                requestStream.Write(bytes, 0, bytes.Length);   //Envia a requisição
            }
            string responseText = string.Empty;

            // GetResponse throws WebException on an HTTP error status, so such replies reach the
            // caller as exceptions rather than as text.
            using (WebResponse response = request.GetResponse())   //Pega a resposta
            using (StreamReader reader = new StreamReader(response.GetResponseStream()))
            {
                responseText = reader.ReadToEnd();
            }

            return responseText; 
        }

        internal string RecepcionarLoteRps(XmlDocument xmlDoc)
        {  
            return (Transmitir(xmlDoc, _servicoNFSe.URLRecepcionarLoteRPS, "RecepcionarLoteRps")); 
        }
        internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc) 
        {
            // Blocks the calling thread for five seconds before the batch query is sent.
            Thread.Sleep(5000);
            return (Transmitir(xmlDoc, _servicoNFSe.URLConsultarLoteRPS, "ConsultarLoteRps")); 
        }
        internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc) 
        {
            Thread.Sleep(5000);
            return (Transmitir(xmlDoc, _servicoNFSe.URLConsultarNfsePorRPS, "ConsultarNfsePorRps")); 
        }
        internal string Cancelar(XmlDocument xmlDoc)
        {
            return (Transmitir(xmlDoc, _servicoNFSe.URLCancelarNfse, "CancelarNfse"));
        }
    }
    #endregion
}
