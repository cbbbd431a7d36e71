/*
 * Helpers for the Azure DevOps handlers. TrataErro filters known error messages,
 * RetornaCodUsuarios maps a DevOps identity to a contact code, and AjustaImagensTexto rewrites
 * rich text so that attachment images are embedded as base64 data. Images are downloaded only from
 * hosts matching the configured base URL, as checked by PertenceAoServidor.
 */
using System;
using System.Linq;
using System.Net;
using Jalritor.ERP.Dominio.ApiControllers.AzureDevops.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Net.Http;
using Evvavex.Cryptography.Aes;
using Evvavex.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.ApiControllers.AzureDevops
{
    internal class Helpers
    {
        /// <summary>
        /// Lowercases the message and returns quietly if it contains any of the five listed
        /// phrases. Otherwise it throws a new T with the lowercased text when T is Exception or
        /// RegraDeNegocioException, and returns without throwing for any other T.
        /// </summary>
        internal static void TrataErro<T>(string exception)
        {
            exception = exception.ToLower();

            if (exception.Contains("responsável não informado")
                || exception.Contains("sprint não encontrada no crm")
                || exception.Contains("não é possível interagir com o responsável")
                || exception.Contains("token pat, não informado para o usuário")
                || exception.Contains("atividade finalizada, não é permitido a edição"))
                return;

            if (typeof(T) == typeof(Exception))
                throw new Exception(exception);
            else if (typeof(T) == typeof(RegraDeNegocioException))
                throw new RegraDeNegocioException(exception);
        }

        internal static int RetornaCodUsuarios(string assignedTo, DataBaseEntities db)
        {
            if (string.IsNullOrWhiteSpace(assignedTo))
                return 0;

            assignedTo = assignedTo.Split('\\').LastOrDefault();

            // When no user matches, FirstOrDefault yields the default value instead of throwing.
            return db.TAB_Usuarios.Where(usu => usu.UsuarioAzureDevops == assignedTo).Select(usu => usu.CodContatos).FirstOrDefault();
        }

        internal static string AjustaImagensTexto(string texto, DataBaseEntities db)
        {
            if (!string.IsNullOrWhiteSpace(texto))
            {
                crm_TAB_ConfiguracoesAzureDevops configuracoes = db.crm_TAB_ConfiguracoesAzureDevops.FirstOrDefault();

                string[] tags = new string[]
                {
                    "<img src=\"https://",
                    "\" alt=Image>",
                    "<img src=\"https://",
                    ".png\">"
                };

                // Splitting on the image-tag fragments removes the fragments themselves, leaving
                // URL pieces and the surrounding text as separate items; empty pieces are dropped.
                var textoInf = texto.Split(tags, StringSplitOptions.RemoveEmptyEntries);

                texto = string.Empty;

                foreach (var item in textoInf)
                {
                    if (item.Contains("?fileName="))
                    {
                        var nomeCompImagem = string.Empty;

                        // Rebuilds the URL on the configured base: offset +5 from ":8081/" lands
                        // on its slash, so the original host and port are replaced.
                        var url = configuracoes.UrlAzureDevops + TextoHelper.Substring(item, item.IndexOf(":8081/") + 5);

                        int index = url.IndexOf(' ');

                        var labelImgLink = string.Empty;

                        // Anything after the first space is tag residue; if it contains '>', the
                        // text after the '>' is kept as a label appended after the image.
                        if (index > 0)
                        {
                            var complemento = TextoHelper.Substring(url, index - 1);

                            url = TextoHelper.Substring(url, 0, index - 1);

                            if (complemento.IndexOf('>') >= 0)
                                labelImgLink = TextoHelper.Substring(complemento, complemento.IndexOf('>') + 1);
                        }

                        var endereco = new Uri(url);

                        // If the host check fails, nomeCompImagem stays empty, so the image is
                        // dropped while its label is still appended.
                        if (PertenceAoServidor(endereco, configuracoes.UrlAzureDevops))
                        {
                            using (var conn = new WebClient())
                            {
                                conn.Credentials = new NetworkCredential(configuracoes.Usuario, AesHelper.DecryptText(configuracoes.Senha));

                                var data = conn.DownloadData(endereco);
                                nomeCompImagem = $"<img src=\"data:image/png;base64, {Convert.ToBase64String(data)}\">";
                            }
                        }

                        texto += nomeCompImagem;
                        texto += labelImgLink;
                    }
                    else
                        texto += item.Replace("style=\"background-color:rgb(255, 255, 255);\"", "");
                }
            }

            return texto;
        }

        private static bool PertenceAoServidor(Uri endereco, string urlBase)
        {
            Uri baseUri;
            // An invalid base URL yields false; otherwise scheme, host, port and user info are
            // compared, ignoring case.
            return Uri.TryCreate(urlBase, UriKind.Absolute, out baseUri)
                && Uri.Compare(endereco, baseUri, UriComponents.SchemeAndServer | UriComponents.UserInfo, UriFormat.UriEscaped, StringComparison.OrdinalIgnoreCase) == 0;
        }
    }
}
