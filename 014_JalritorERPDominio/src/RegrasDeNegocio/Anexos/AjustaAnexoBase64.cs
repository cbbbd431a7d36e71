/*
 * Rewrites an HTML string so that image sources pointing at attachment links are replaced by
 * inline base64 data URIs. Ajustar finds each img src with a regex and passes it to
 * ProcessarImagemBase64. That method keeps only sources containing nomeArquivo, cod and origem,
 * parses their query string, loads the bytes through BuscarAnexos and detects the file type. It
 * then builds the data URI. Any failure gives null, which leaves that src as it was.
 */
using Evvavex.Util;
using Jalritor.Util.UI;
using Jalritor.Util;
using System;
using System.Text.RegularExpressions;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Anexos
{
    public class AjustaAnexoBase64
    {
        /// <summary>
        /// Group 1 captures the text between the double quotes of src; a src in single quotes is
        /// not matched.
        /// </summary>
        private const string PADRAO_REGEX_IMAGENS = @"<img[^>]*src=""([^""]+)""";

        public AjustaAnexoBase64() { }

        public string Ajustar(string textoHtml)
        {
            if (string.IsNullOrEmpty(textoHtml))
                return textoHtml;

            // Usar regex para encontrar todas as imagens no conteúdo HTML
            var matches = Regex.Matches(textoHtml, PADRAO_REGEX_IMAGENS);

            foreach (Match match in matches)
            {
                string src = match.Groups[1]?.Value ?? string.Empty;
                string novoSrc = ProcessarImagemBase64(src);

                // Se houver retorno, atualiza a imagem para base64
                if (!string.IsNullOrEmpty(novoSrc))
                {
                    // Replace swaps every occurrence of the src text anywhere in the HTML, not
                    // only inside this tag.
                    textoHtml = textoHtml.Replace(src, novoSrc);
                }
            }

            return textoHtml;
        }

        private string ProcessarImagemBase64(string src)
        {
            try
            {
                // Verificar se a URL contém os parâmetros e origem necessários
                if (!src.Contains("nomeArquivo") || !src.Contains("cod") || !src.Contains("origem"))
                    return null;

                // Extrair a query string da URL
                var queryString = src.Substring(src.IndexOf('?') + 1);
                // The query was taken after the first '?'; with no '?', IndexOf gives -1, so the
                // whole src is parsed.
                var queryParams = HttpUtility.ParseQueryString(queryString);

                // Extrair os parâmetros da query string
                var origem = queryParams["origem"].Int().RetornaEnum<OrigemAnexo>();
                var nomeArquivo = queryParams["nomeArquivo"].String();
                var codArquivo = queryParams["cod"].Int();
                byte[] arquivo = new BuscarAnexos(codArquivo, origem).Buscar(nomeArquivo);

                Tuple<string, string> tipoArquivo = ArquivosHelper.RetornaExtensaoMimeType(arquivo);

                // Item2 of the detected type tuple becomes the media type, e.g.
                // "data:<type>;base64,<bytes>".
                return $"data:{tipoArquivo.Item2};base64,{Convert.ToBase64String(arquivo)}";

            }
            catch (Exception)
            {
                return null;
            }
        }
    }
}
