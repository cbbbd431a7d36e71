/*
 * Posts NFSe XML documents to a web service as JSON and returns the reply reparsed as XML text.
 * Each public method takes one URL from the service configuration, appends the lowercased UF and
 * trimmed, lowercased municipality as path segments, and wraps the document's InnerXml with the
 * configured username and password in the JSON body.
 */
using System;
using System.Text;
using Jalritor.Util.API;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using System.Net;
using System.IO;
using Jalritor.NFS_e;
using System.Net.Http;
using Evvavex.Serialization.Json;
using Evvavex.Serialization.Xml;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.NFS_e.Centi_2_0
{
    public class Transmissao : TransmissaoNFSe
    {
        private string _token = string.Empty;
        
        public Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado) : base(servicoNFSe, certificado, null)
        {
        }

        #region [ Transmitir Metodos ]
        public string Transmitir(XmlDocument xmlDoc, string uf, string municipio)
        {
            // With base B, uf "SP" and municipio " Campinas ", the target is "B/sp/campinas".
            return Transmitir($"{_servicoNFSe.URLRecepcionarLoteRPS}/{uf.ToLower()}/{municipio.Trim().ToLower()}", "application/json", MontaJsonEnvioNfse(xmlDoc));
        }

        public string ConsultarNFSe(XmlDocument xmlDoc, string uf, string municipio)
        {
            return Transmitir($"{_servicoNFSe.URLConsultarNfse}/{uf.ToLower()}/{municipio.Trim().ToLower()}", "application/json", MontaJsonEnvioNfse(xmlDoc));
        }
        public string CancelarNfse(XmlDocument xmlDoc, string uf, string municipio)
        {
            return Transmitir($"{_servicoNFSe.URLCancelarNfse}/{uf.ToLower()}/{municipio.Trim().ToLower()}", "application/json", MontaJsonEnvioNfse(xmlDoc));
        }

        private string Transmitir(string url, string contentType = "application/json", string body = "")
        {
            try
            {
                string retorno = string.Empty;

                using (var httpClient = new HttpClient())
                {
                    // Minus one millisecond is the infinite timeout, so the call waits until the
                    // server answers.
                    httpClient.Timeout = TimeSpan.FromMilliseconds(-1);
                    var body1 = new StringContent(body, Encoding.UTF8, contentType);
                    // .Result blocks the caller; the response status is not checked, so any body
                    // is read and parsed.
                    var response = httpClient.PostAsync(new Uri(url), body1).Result;

                    retorno = response.Content.ReadAsStringAsync().Result;
                }

                // A body that is not well-formed XML throws here and is rewrapped by the general
                // catch.
                XmlDocument retornoDoc = Jalritor.NFS_e.UtilNfse.XMLHelper.CarregarXmlMemoria(retorno, false);
                return retornoDoc.InnerXml;
            }
            catch (WebException erro)
            {
                String erroCompleto = erro.Message;
                // The server's error body replaces the exception message.
                using (StreamReader reader = new StreamReader(erro.Response.GetResponseStream()))
                    erroCompleto = reader.ReadToEnd();

                throw new Exception(erroCompleto);
            }
            catch (Exception erro)
            {
                // Keeps the original message and passes the exception as the inner exception.
                throw new Exception(erro.Message, erro);
            }
        }
        #endregion

        #region [ Montar JSON ]
        private string MontaJsonEnvioNfse(XmlDocument xmlDoc)
        {
            // The anonymous type's property names become the JSON keys xml, username and password.
            return JsonHelper.SerializeObject(new { xml = xmlDoc.InnerXml, username = _servicoNFSe.Username, password = _servicoNFSe.Password });
        }
        #endregion
    }
}
