/*
 * GEFISCO requests are sent over HTTP, and the answer comes back as raw text. GravarNota and
 * CancelarNota only choose the URL from the service record and pass the document to Enviar. Enviar
 * builds the SOAP envelope with GeraEnvelope, posts it with the client certificate when one is
 * given, and reads the reply body.
 */
using System;
using System.IO;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e.GEFISCO_1_0
{
    /// <summary>
    /// Posts the LeRPSeGravaNota document to the GEFISCO web service in a SOAP envelope, with the
    /// client certificate, and returns the answer as received. Recording a note and cancelling it
    /// are the same operation (the note's sSituacao tells them apart), each at its own URL.
    /// </summary>
    internal class Transmissao
    {
        private const string NamespaceServico = "http://tempuri.org";

        private readonly SIS_ServicoNFSe _servicoNFSe;
        private readonly X509Certificate2 _certificado;

        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _servicoNFSe = servicoNFSe;
            _certificado = certificado;
        }

        internal string GravarNota(XmlDocument xmlDoc)
        {
            return Enviar(_servicoNFSe.URLRecepcionarLoteRPS, xmlDoc);
        }

        internal string CancelarNota(XmlDocument xmlDoc)
        {
            return Enviar(_servicoNFSe.URLCancelarNfse, xmlDoc);
        }

        internal static string GeraEnvelope(XmlDocument xmlDoc)
        {
            // Only the root's OuterXml goes inside the Body, so any XML declaration of the
            // document is dropped.
            return "<soapenv:Envelope xmlns:soapenv=\"http://schemas.xmlsoap.org/soap/envelope/\">"
                 + "<soapenv:Header/><soapenv:Body>" + xmlDoc.DocumentElement.OuterXml + "</soapenv:Body></soapenv:Envelope>";
        }

        private string Enviar(string url, XmlDocument xmlDoc)
        {
            byte[] corpo = Encoding.UTF8.GetBytes(GeraEnvelope(xmlDoc));

            // ServicePointManager is process-wide, so this also sets TLS 1.2 for every later
            // request of the application.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(url);
            request.Method = "POST";
            request.ContentType = "text/xml;charset=utf-8";
            // SOAPAction is the namespace joined by a slash to the root's local name. A
            // LeRPSeGravaNota root gives the namespace followed by "/LeRPSeGravaNota".
            request.Headers.Add("SOAPAction", NamespaceServico + "/" + xmlDoc.DocumentElement.LocalName);
            // The length is the UTF-8 byte count, not the character count. For example, "ç" is one
            // character but two bytes.
            request.ContentLength = corpo.Length;
            if (_certificado != null)
                request.ClientCertificates.Add(_certificado);

            using (Stream stream = request.GetRequestStream())
                stream.Write(corpo, 0, corpo.Length);

            try
            {
                using (WebResponse response = request.GetResponse())
                using (StreamReader reader = new StreamReader(response.GetResponseStream()))
                    return reader.ReadToEnd();
            }
            catch (WebException ex)
            {
                // When there is no HTTP response at all, the WebException's message is raised as
                // an NFSeCustomException. When the server did answer with an error status, its
                // body is returned below as if the call had succeeded, and the caller reads that
                // body.
                if (ex.Response == null)
                    throw new NFSeCustomException(ex.Message);
                using (StreamReader reader = new StreamReader(ex.Response.GetResponseStream()))
                    return reader.ReadToEnd();
            }
        }
    }
}
