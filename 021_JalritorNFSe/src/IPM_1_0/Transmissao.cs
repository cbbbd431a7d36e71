/*
 * Posts an XML file and the service login to the IPM web service as a multipart/form-data request
 * and returns the response body as a string. Each public entry point (send, query, cancel) differs
 * only in the URL it takes from SIS_ServicoNFSe. Transmitir builds the text fields and the file
 * field, and sendHttpRequest writes the multipart body by hand, optionally adds a Basic
 * Authorization header, and reads the reply. An instance holds the service settings and
 * certificate given at construction.
 */
using System;
using System.Web.Security;
using System.Security.Cryptography.X509Certificates;
using System.Net;
using System.IO;
using System.Text;

using System.Collections.Specialized;
using Evvavex.Cryptography.Base64;
using System.Globalization;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.IPM_1_0
{
    internal class Transmissao
    {
        private X509Certificate2 _certificado;
        private SIS_ServicoNFSe _servicoNFSe;
        /// <summary>
        /// Per instance, so each service keeps its own Basic authentication setting.
        /// </summary>
        private bool _autenticaocaoBasic;

        internal Transmissao(SIS_ServicoNFSe servicoNFSe,
                             X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
            // The flag is copied once. Changing UtilizarAutenticacaoBasic on the service object
            // later does not affect an existing Transmissao.
            _autenticaocaoBasic = servicoNFSe.UtilizarAutenticacaoBasic;
        }

        /// <summary>
        /// Método para realizar o envio do XML para a prefeitura. 
        /// Primeiro parâmetro é o código TOM do município do prestador
        /// Segundo parâmetro é o caminho do arquivo de envio
        /// Terceiro parâmetro é a URL do Web Service
        /// </summary>
        /// <param name="filePath"></param>
        /// <returns></returns>
        public string Transmitir(string codigoTOMMunicipioPrestador, string filePath, string url)
        {
            NameValueCollection nvc = new NameValueCollection();
            NameValueCollection fileCol = new NameValueCollection();

            //Form para autenticação com a NFSe
            nvc.Add("login", _servicoNFSe.Username);
            // The order matters: sendHttpRequest builds the Basic header from values[0] and
            // values[1], so login must stay first and senha second.
            nvc.Add("senha", _servicoNFSe.Password);
            nvc.Add("cidade", codigoTOMMunicipioPrestador);

            //Form para envio do arquivo
            fileCol.Add("f1", filePath);
            
            return sendHttpRequest(url, nvc, fileCol);
        }

        /// <summary>
        /// Envia a request para a API
        /// </summary>
        /// <param name="url"></param>
        /// <param name="values"></param>
        /// <param name="files"></param>
        /// <returns></returns>
        private string sendHttpRequest(string url, NameValueCollection values, NameValueCollection files = null)
        {
            #region Configuração inicial

            // The boundary uses the current tick count in hex, so each request gets a different
            // separator that is unlikely to appear in the uploaded XML.
            string boundaryString = "----------------------------" + DateTime.Now.Ticks
                                              .ToString("x");

            // Each part is preceded by CRLF, "--boundary" and CRLF. The trailer closes the body
            // with "--boundary--".
            byte[] boundarybytes = System.Text.Encoding.UTF8.GetBytes("\r\n--" + boundaryString + "\r\n");
            byte[] trailer = System.Text.Encoding.UTF8.GetBytes("\r\n--" + boundaryString + "--\r\n");

            byte[] header = System.Text.Encoding.ASCII.GetBytes("--" + boundaryString + "\r\n");
            
            HttpWebRequest webRequest2 = (HttpWebRequest)WebRequest.Create(url);

            webRequest2.ContentType = "multipart/form-data; boundary=" + boundaryString;
            webRequest2.Method = "POST";
            webRequest2.KeepAlive = true;
            // The process's default network credentials are attached as well, independent of the
            // Basic header below.
            webRequest2.Credentials = System.Net.CredentialCache.DefaultCredentials;

            #endregion
                          
            //Caso a autenticação basic esteja configurada seta no Header
            //do webRequest2
            if (_autenticaocaoBasic)
            {
                // This yields "Basic " plus base64 of "login:senha", using the first two values in
                // insertion order.
                string authString = Base64Helper.Base64Encode(string.Format("{0}:{1}", values[0], values[1]));
                webRequest2.Headers.Add("Authorization", "Basic " + authString);
            }

            //Cria o Post object
            Stream requestStream = webRequest2.GetRequestStream();

            //Form para autenticação com a NFSe
            foreach (string key in values.Keys)
            {       
                // Each text field is written as a boundary followed by its Content-Disposition
                // header, a blank line and the value, with no extra headers.
                string formitem = string.Format(@"Content-Disposition: form-data; name=""{0}"";" + "\r\n\r\n{1}", key, values[key]);
                byte[] formitembytes = System.Text.Encoding.UTF8.GetBytes(formitem);
                requestStream.Write(boundarybytes, 0, boundarybytes.Length);
                requestStream.Write(formitembytes, 0, formitembytes.Length);
            }
            
            //Form para envio do arquivo
            if (files != null)
            {
                foreach (string key in files.Keys)
                {
                    if (File.Exists(files[key]))
                    {
                        int bytesRead = 0;
                        byte[] buffer = new byte[2048];
                        // The filename parameter carries the full local path exactly as given, and
                        // the content is labelled application/octet-stream.
                        string headerTemplate = string.Format("Content-Disposition: form-data; name=\"{0}\"; filename=\"{1}\"\r\nContent-Type: application/octet-stream\r\n\r\n", key, files[key]);

                        byte[] headerbytes = System.Text.Encoding.UTF8.GetBytes(headerTemplate);
                        requestStream.Write(boundarybytes, 0, boundarybytes.Length);
                        requestStream.Write(headerbytes, 0, headerbytes.Length);

                        using (FileStream fileStream = new FileStream(files[key], FileMode.Open, FileAccess.Read))
                        {
                            // The file is copied in 2048-byte chunks, so large files are never
                            // loaded fully into memory.
                            while ((bytesRead = fileStream.Read(buffer, 0, buffer.Length)) != 0)
                            {
                                requestStream.Write(buffer, 0, bytesRead);
                            }

                            fileStream.Close();

                        }
                    }
                }
            }
            
            //Finaliza o envio da API            
            requestStream.Write(trailer, 0, trailer.Length);
            // The request stream must be closed before GetResponse, or the request is not sent. A
            // non-success HTTP status makes GetResponse throw WebException.
            requestStream.Close();

            //Pegando o retorno da API
            CultureInfo culture = new CultureInfo("pt-BR");

            // The reply is decoded with the ANSI code page of the pt-BR culture rather than UTF-8,
            // even though the request parts were encoded as UTF-8.
            using (var reader = new System.IO.StreamReader(webRequest2.GetResponse().GetResponseStream(), System.Text.Encoding.GetEncoding(culture.TextInfo.ANSICodePage))) 
            {
                return reader.ReadToEnd();
            }
        
        }
        
        /// <summary>
        /// Uses the lot-reception URL. ConsultarNFSe and Cancelar send the same form to their own
        /// URLs.
        /// </summary>
        internal string EnviarNFse(string codigoTOMMunicipioPrestador, string filePath)
        {
            return this.Transmitir(codigoTOMMunicipioPrestador, filePath, _servicoNFSe.URLRecepcionarLoteRPS);
        }

        internal string ConsultarNFSe(string codigoTOMMunicipioPrestador, string filePath)
        {
            return this.Transmitir(codigoTOMMunicipioPrestador, filePath, _servicoNFSe.URLConsultarNfse);
        }

        internal string Cancelar(string codigoTOMMunicipioPrestador, string filePath)
        {
            return this.Transmitir(codigoTOMMunicipioPrestador, filePath, _servicoNFSe.URLCancelarNfse);
        }
    }
}
