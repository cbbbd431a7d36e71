using System;
using System.IO;
using System.Net;
using System.Security;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e.Infisc_1_1
{
    /// <summary>
    /// Posts the signed documents to the Infisc web service in a SOAP envelope, with the client
    /// certificate, and returns the answer as received. Its callers read the result from the
    /// "return" element, where it comes as escaped XML, or, for municipality 4318002, straight
    /// inside the operation's response element; the request goes the same way: escaped inside
    /// the operation, or inline for that municipality.
    /// </summary>
    internal class Transmissao
    {
        private const string NamespaceServico = "http://ws.pc.gif.com.br/";

        private readonly SIS_ServicoNFSe _servicoNFSe;
        private readonly X509Certificate2 _certificado;
        private readonly CAD_NFSe _nfse;

        internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado, CAD_NFSe nfse)
        {
            _servicoNFSe = servicoNFSe;
            _certificado = certificado;
            _nfse = nfse;
        }

        internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
        {
            return Enviar(_servicoNFSe.URLRecepcionarLoteRPS, "enviarLoteNotas", xmlDoc);
        }

        internal string ConsultarSituacaoLote(XmlDocument xmlDoc)
        {
            return Enviar(_servicoNFSe.URLConsultarSituacaoLoteRPS, "obterCriticaLote", xmlDoc);
        }

        internal string Cancelar(XmlDocument xmlDoc)
        {
            return Enviar(_servicoNFSe.URLCancelarNfse, "cancelarNotaFiscal", xmlDoc);
        }

        /// <summary>
        /// Wraps the document (without its XML declaration) in the operation element of a SOAP 1.1
        /// envelope.
        /// </summary>
        internal string GeraEnvelope(XmlDocument xmlDoc, string operacao)
        {
            string documento = xmlDoc.DocumentElement.OuterXml;
            if (_nfse.Emi_Cod_MunicipioIBGE != 4318002)
                documento = SecurityElement.Escape(documento);

            return "<soapenv:Envelope xmlns:soapenv=\"http://schemas.xmlsoap.org/soap/envelope/\" xmlns:ws=\"" + NamespaceServico + "\">"
                 + "<soapenv:Header/><soapenv:Body>"
                 + "<ws:" + operacao + ">" + documento + "</ws:" + operacao + ">"
                 + "</soapenv:Body></soapenv:Envelope>";
        }

        private string Enviar(string url, string operacao, XmlDocument xmlDoc)
        {
            byte[] corpo = Encoding.UTF8.GetBytes(GeraEnvelope(xmlDoc, operacao));

            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(url);
            request.Method = "POST";
            request.ContentType = "text/xml;charset=utf-8";
            request.Headers.Add("SOAPAction", NamespaceServico + operacao);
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
                // A SOAP fault comes with an error status; its body is the answer the callers read.
                if (ex.Response == null)
                    throw new NFSeCustomException(ex.Message);
                using (StreamReader reader = new StreamReader(ex.Response.GetResponseStream()))
                    return reader.ReadToEnd();
            }
        }
    }
}
