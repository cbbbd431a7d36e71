/*
 * Saves each image in an HTML text as a file in the record's folder. It then rewrites the src as a
 * relative query of file name, code and origin, the form AjustaAnexoUrl later expands. Sources
 * that already point at the attachment API are only cut down to their query. Inline base64 images
 * are decoded and absolute http or https URLs are downloaded. Anything else, or any failure,
 * leaves the src unchanged.
 */
using System;
using System.Linq;
using System.Text.RegularExpressions;
using System.Net;
using Evvavex.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Anexos
{
    public class GravaAjustaAnexoApi
    {
        const string PADRAO_REGEX_IMAGENS = "<img[^>]*src=\"([^\"]+)\"";

        private readonly OrigemAnexo _origem;
        private readonly string _path;
        private readonly int _cod;

        public GravaAjustaAnexoApi(OrigemAnexo origem, string path, int cod)
        {
            _origem = origem;
            _path = path;
            _cod = cod;
        }

        public string GravarAjustar(string textoHtml)
        {
            if (string.IsNullOrEmpty(textoHtml))
                return textoHtml;

            var matches = Regex.Matches(textoHtml, PADRAO_REGEX_IMAGENS);
            foreach (Match match in matches)
            {
                string src = match.Groups[1]?.Value ?? string.Empty;

                string novoSrc = ProcessarImagem(src);

                if (!string.IsNullOrEmpty(novoSrc))
                {
                    // Replace rewrites every occurrence of this source in the text, not only this
                    // tag.
                    textoHtml = textoHtml.Replace(src, novoSrc);
                }  
            }

            return textoHtml;
        }

        private string ProcessarImagem(string src)
        {
            
            try
            {
                string novoSrc = null;

                if (src.Contains("api/anexos/retornaAnexo"))
                {

                    // Without a '?', Substring throws and the catch returns null, so the src is
                    // left as it is.
                    novoSrc = src.Replace("&amp;", "&").Substring(src.IndexOf('?'));

                }
                else
                {
                    byte[] anexo;

                    if (src.StartsWith("data:image"))
                    {
                        // Everything after the first comma is taken as the payload. Invalid base64
                        // throws here and is caught below.
                        string base64 = src.Substring(src.IndexOf(",") + 1);
                        anexo = Convert.FromBase64String(base64);
                    }
                    else
                    {
                        Uri uri;
                        // Relative URLs and any scheme other than http or https are refused
                        // instead of downloaded.
                        if (!Uri.TryCreate(src, UriKind.Absolute, out uri)
                            || (uri.Scheme != Uri.UriSchemeHttp && uri.Scheme != Uri.UriSchemeHttps))
                            return null;

                        using (WebClient wc = new WebClient())
                        {
                            anexo = wc.DownloadData(uri);
                        }
                    }

                    string guid = Guid.NewGuid().ToString();
                    int random = new Random().Next();
                    // A GUID plus a random number form the key, so repeated saves of the same
                    // image get distinct keys.
                    string uniqueKey = $"{guid}{random}";

                    // The extension is taken from the bytes themselves, not from the source URL.
                    var extensao = ArquivosHelper.RetornaExtensaoMimeType(anexo);

                    var nomeArquivo = ArquivosHelper.SalvarArquivo(anexo, _path, uniqueKey, extensao.Item2, false, "");

                    novoSrc = $"?nomeArquivo={nomeArquivo}&cod={_cod}&origem={_origem.RetornaIdDoEnumerado()}";
                }

                return novoSrc;
            }
            catch (Exception)
            {
                return null;
            }
            
        }

    }



}
