/*
 * Provides the HTTP client for the municipal NFS-e API. The constructor first requests an OAuth
 * token with the service's client credentials and keeps the access token. Each public call then
 * sends that token as a Bearer header to a URL taken from SIS_ServicoNFSe: sending and cancelling
 * post XML, and the two queries issue GETs with path parameters. Every call goes through the
 * private Transmitir, which attaches the client certificate, returns the response body as text
 * even for HTTP errors, and strips angle brackets inside message elements so the text parses as
 * XML.
 */
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Softplan_1_0.Serializacao;
using System;
using System.IO;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;

namespace Jalritor.NFS_e.Softplan_1_0
{
    public class Transmissao : TransmissaoNFSe
    {
        /// <summary>
        /// Set once by the constructor and reused by every call of this instance.
        /// </summary>
        private string _token = string.Empty;

        public Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
            : base(servicoNFSe, certificado)
        {
            AutenticaUsuarioPrefeitura();
        }

        public string Transmitir(XmlDocument xmlDoc)
        {
            return Transmitir(_servicoNFSe.URLRecepcionarLoteRPS, "POST", "Bearer", _token, "application/xml", xmlDoc.InnerXml);
        }

        public string ConsultarLote(string codigoVerificacao, string inscricaoMunicipal)
        {
            // The URL is the base followed by /codigoVerificacao/inscricaoMunicipal, with the
            // values appended as given.
            return Transmitir(_servicoNFSe.URLConsultarLoteRPS + "/" + codigoVerificacao + "/" + inscricaoMunicipal, "GET", "Bearer", _token, "application/xml", "");
        }

        public string ConsultarNFSe(string numero, string inscricaoMunicipal)
        {
            return Transmitir(_servicoNFSe.URLConsultarNfse + "/" + numero + "/" + inscricaoMunicipal, "GET", "Bearer", _token, "application/xml", "");
        }

        public string Cancelar(XmlDocument xmlDoc)
        {
            return Transmitir(_servicoNFSe.URLCancelarNfse, "POST", "Bearer", _token, "application/xml", xmlDoc.InnerXml);
        }

        private void AutenticaUsuarioPrefeitura()
        {
            var body = TokenAuthorization.CredenciaisTokenBodyEnvio(_servicoNFSe.Username, 
                                                                 _servicoNFSe.Password, 
                                                                _servicoNFSe.Client_ID, 
                                                                _servicoNFSe.Client_Secret);
            var token = TokenAuthorization.EncodeTokenBasic(_servicoNFSe.Client_ID, _servicoNFSe.Client_Secret);
            // The token request authenticates with Basic client credentials rather than the Bearer
            // token, and it posts a form-encoded body.
            var retornoToken = Transmitir(_servicoNFSe.URLGeradorToken, "POST", "Basic", token,
                "application/x-www-form-urlencoded",
                body);
            // Only access_token is kept from the reply.
            _token = TokenAuthorization.Deserialize(retornoToken).access_token;
        }

        private static string AjustaXMLRetorno(string text)
        {
            // Removes < and > between <message> and </message>; for example, <message>valor
            // <0></message> becomes <message>valor 0</message>. The match does not span line
            // breaks.
            return Regex.Replace(text, @"(?<=<message>)(.*?)(?=<\/message>)", match =>
                 Regex.Replace(match.Value, "<|>", string.Empty));
        }

        private string Transmitir(string url, string tipoRequisicao, string tipoAutenticacao, string tokenAcesso, string ContentType = "application/x-www-form-urlencoded", string body = "")
        {
            try
            {
                var httpWReq = (HttpWebRequest)WebRequest.Create(url);
                httpWReq.Method = tipoRequisicao;

                httpWReq.ClientCertificates.Add(_certificado);
                httpWReq.Headers.Add("Authorization", tipoAutenticacao + " " + tokenAcesso);
                httpWReq.ContentType = ContentType;

                // An empty or whitespace-only body, as the GET queries pass, sends no request
                // body.
                if (!string.IsNullOrWhiteSpace(body))
                {
                    // UTF-8 encoding keeps accented text as written.
                    byte[] byteArray = Encoding.UTF8.GetBytes(body);
                    httpWReq.ContentLength = byteArray.Length;
                    using (Stream dataStream = httpWReq.GetRequestStream())
                    {
                        dataStream.Write(byteArray, 0, byteArray.Length);
                    }
                }

                var retorno = string.Empty;
                using (var response = httpWReq.GetResponse())
                {
                    using (var sr = new StreamReader(response.GetResponseStream()))
                    {
                        retorno = sr.ReadToEnd();
                    }
                }
                return AjustaXMLRetorno(retorno);
            }
            catch (WebException wex)
            {
                var message = wex.Message;
                // An HTTP error status raises a WebException, and its response body is returned
                // like a normal reply so the callers' ResponseError check sees it. Without a
                // response, the exception message is returned instead.
                if (wex.Response != null)
                {
                    using (var sr = new StreamReader(wex.Response.GetResponseStream()))
                    {
                        message = sr.ReadToEnd();
                    }
                }
                return AjustaXMLRetorno(message);
            }
            catch (Exception ex)
            {
                // Any other failure is rethrown wrapped, with the original kept as the inner
                // exception.
                throw new Exception(ex.Message, ex);
            }
        }
    }
}
