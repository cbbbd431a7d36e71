/*
 * Rewrites image sources in an HTML text into absolute links on the current web server. Ajustar
 * finds each double-quoted src of an img tag and passes it to ProcessarImagemServidor. That method
 * only acts on sources whose query carries nomeArquivo, cod and origem, which is the form
 * GravaAjustaAnexoApi writes. It maps the origin to the client's folder, prefixes the request's
 * scheme, host, port and application root, and appends the file name. Any source it cannot handle
 * is left as it was.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using System;
using System.Text.RegularExpressions;
using Jalritor.Util.UI;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Anexos
{
    public class AjustaAnexoUrl
    {
        const string PADRAO_REGEX_IMAGENS = "<img[^>]*src=\"([^\"]+)\"";

        private readonly OrigemAnexo _origem;
        private readonly string _pathImagens;
        private readonly int _cod;
        private readonly DataBaseEntities _db;

        public AjustaAnexoUrl(OrigemAnexo origem, string pathImagens, int cod, DataBaseEntities db)
        {
            _origem = origem;
            _pathImagens = pathImagens;
            _cod = cod;
            _db = db ?? new DataBaseEntities();
        }

        public string Ajustar(string textoHtml)
        {
            if (string.IsNullOrEmpty(textoHtml))
                return textoHtml;

            // Single-quoted or unquoted src attributes do not match this pattern and are never
            // touched.
            var matches = Regex.Matches(textoHtml, PADRAO_REGEX_IMAGENS);
            foreach (Match match in matches)
            {
                string src = match.Groups[1]?.Value ?? string.Empty;

                string novoSrc = ProcessarImagemServidor(src);

                if (!string.IsNullOrEmpty(novoSrc))
                {
                    // Replace changes every occurrence of the old source anywhere in the text, not
                    // only inside this tag.
                    textoHtml = textoHtml.Replace(src, novoSrc);
                }
            }

            return textoHtml;
        }

        private string ProcessarImagemServidor(string src)
        {

            try
            {

                string novoSrc = string.Empty;

                // This needs HttpContext.Current. Without a request it throws, the catch returns
                // null, and nothing is replaced.
                string link = string.Format("{0}://{1}:{2}/{3}", HttpContext.Current.Request.Url.Scheme, HttpContext.Current.Request.Url.Host, HttpContext.Current.Request.Url.Port, Jalritor.Util.UI.UrlHelper.ResolveUrl("~/", HttpContext.Current));


                if (src.Contains("nomeArquivo") && src.Contains("cod") && src.Contains("origem"))
                {

                    if (!(src.Contains("nomeArquivo") && src.Contains("cod")) || !src.Contains("origem"))
                        return null;

                    // If there is no '?', IndexOf gives -1, so the whole source is parsed as a
                    // query.
                    string query = src.Substring(src.IndexOf('?') + 1);

                    var qscoll = System.Web.HttpUtility.ParseQueryString(query);

                    OrigemAnexo origem = EnumHelper.RetornaEnum<OrigemAnexo>(Evvavex.Util.ConversorHelper.Int(qscoll["origem"]));
                    string nomeArquivo = Evvavex.Util.ConversorHelper.String(qscoll["nomeArquivo"]);
                    int cod = Evvavex.Util.ConversorHelper.Int(qscoll["cod"]);


                    PathCliente pathCliente = new PathCliente(_db.SessionUser.CodigoCliente);

                    string path = string.Empty;

                    // Any other origin leaves path empty, so only '/' and the file name follow the
                    // base link.
                    switch (origem)
                    {
                        case OrigemAnexo.Atividades_Texto:
                            path = pathCliente.CRMAtividadesImagens(cod);
                            break;
                        case OrigemAnexo.Biblioteca_Texto:
                            path = pathCliente.CRMBibliotecaImagens(cod);
                            break;
                        case OrigemAnexo.Biblioteca_Anexo:
                            path = pathCliente.CRMBibliotecaAnexos(cod);
                            break;

                    }

                    novoSrc = link + path.Replace("~/", "") + "/" + nomeArquivo;

                }
                // An empty result means the source did not carry the three keys. Ajustar treats it
                // like null and makes no change.
                return novoSrc;
            }
            catch (Exception)
            {
                return null;
            }

        }
    }
}
