/*
 * Helpers that save, delete, move, copy and open files under virtual paths mapped through the
 * current request, and that classify files by extension or content. The save overloads build a
 * cleaned name with RetornaNomeArquivo, map the folder, create it if absent and write.
 * SalvarImagem checks the extension first, then reuses the posted-file save or
 * ImagemHelper.GeraThumbnail. Opening a file either emits a window.open script for extensions
 * listed in RetornaExtensoesRenderizadasPeloNavegador, or stores the file or bytes in Session
 * under a random key and sends the browser to RL_Visualizacao.aspx with that key. Several methods
 * rewrap failures as RegraDeNegocioException carrying only the message.
 */
using MimeDetective;
using MimeDetective.Engine;
using MimeDetective.Storage;
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using System.Web.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;

namespace Jalritor.Util.UI
{
    public static class ArquivosHelper
    {
        /// <summary>
        /// Saves the upload under the mapped folder and returns the name actually used. If
        /// nomeArquivo is empty or has no dot, the upload's own name is kept and nomeArquivo
        /// becomes a suffix. If it has a dot, it replaces the upload's name altogether.
        /// </summary>
        public static string SalvarArquivo(HttpPostedFile arquivo, string path, string nomeArquivo = "")
        {
            try
            {
                string novoNomeArquivo = RetornaNomeArquivo(arquivo.FileName, nomeArquivo);

                path = HttpContext.Current.Request.MapPath(path);
                if (!Directory.Exists(path))
                    Directory.CreateDirectory(path);

                // Folder and name are joined with a backslash separator.
                arquivo.SaveAs(string.Format(@"{0}\{1}", path, novoNomeArquivo));

                return novoNomeArquivo;
            }
            catch (Exception ex)
            {
                // Callers get a RegraDeNegocioException carrying only the original message, not
                // the original exception.
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        /// <param name="arquivoBase64">Informar arquivo encodado na base64</param>
        /// <param name="path">caminho</param>
        /// <param name="nomeArquivo">Nome arquivo, para pegar a extensão do arquivo</param>
        /// <param name="nomeArquivoContinuacao">Adiciona em continuação ao nome do arquivo, pode ser um texto ou o GUID</param>
        public static string SalvarArquivo(string arquivoBase64, string path, string nomeArquivo, string nomeArquivoContinuacao)
        {
            // nomeArquivo supplies name and extension, and nomeArquivoContinuacao is appended as
            // "_suffix". If the suffix contains a dot, it is used as the whole name instead.
            string novoNomeArquivo = RetornaNomeArquivo(nomeArquivo, nomeArquivoContinuacao);

            path = HttpContext.Current.Request.MapPath(path);
            if (!Directory.Exists(path))
                Directory.CreateDirectory(path);

            // Plain concatenation with no separator, so the mapped path must already end in one
            // for the file to land inside the folder.
            path += novoNomeArquivo;

            // Invalid Base64 throws FormatException, which this overload does not wrap.
            byte[] fileBytes = Convert.FromBase64String(arquivoBase64);
            File.WriteAllBytes(path, fileBytes);

            return novoNomeArquivo;
        }

        /// <summary>
        /// When mimeType is given, the extension comes from nomeArquivo or else from the MIME
        /// subtype, and every dot is stripped from the name before it is appended. Example:
        /// "rel.v2" with "application/pdf" keeps ".v2" and gives "relv2.v2". "rel" with
        /// "application/x-zip-compressed" gives ".x-zip-compressed", mapped to ".zip", so
        /// "rel.zip". Without mimeType the name is used as given.
        /// </summary>
        public static string SalvarArquivo(byte[] bytes, string pasta, string nomeArquivo, string mimeType, bool retornaCaminhoExterno = false, string caminhoExterno = "")
        {
            string fileName = string.Empty;
            if (!string.IsNullOrWhiteSpace(mimeType))
            {
                string ext = Path.GetExtension(nomeArquivo);
                if (string.IsNullOrEmpty(ext))
                    ext = "." + mimeType.Substring(mimeType.IndexOf("/") + 1);

                if (ext == ".x-zip-compressed")
                    ext = ".zip";

                if (ext == ".x-gz-compressed")
                    ext = ".gz";

                nomeArquivo = nomeArquivo.Replace(".", "");
                nomeArquivo = nomeArquivo + ext;
            }

            if (!Directory.Exists(HttpContext.Current.Request.MapPath(pasta)))
                Directory.CreateDirectory(HttpContext.Current.Request.MapPath(pasta));

            fileName = Path.Combine(HttpContext.Current.Request.MapPath(pasta), nomeArquivo);
            // An existing file of the same name is overwritten.
            File.WriteAllBytes(fileName, bytes);

            if (retornaCaminhoExterno)
            {
                string host = string.Empty;
                if (string.IsNullOrEmpty(caminhoExterno))
                {
                    host = string.Format("{0}://{1}:{2}/{3}", HttpContext.Current.Request.Url.Scheme, HttpContext.Current.Request.Url.Host, HttpContext.Current.Request.Url.Port, UrlHelper.ResolveUrl("~/", HttpContext.Current));
                }
                else
                    host = caminhoExterno;

                if (host.LastIndexOf("/") == (host.Length - 1)) host = host.Remove(host.LastIndexOf("/")); //Para evitar guardar dois barras no caminho externo. Exemplo: http://127.0.0.1:8081//PortalAutor_293/Upload/sd-w7.jpg

                // Drops "~/" and collapses "//". Example: pasta "~/Upload/" and name "a.png" give
                // "~/Upload//a.png", then "Upload//a.png", then "Upload/a.png".
                string caminho = (pasta + "/" + nomeArquivo).Replace("~/", "").Replace("//", "/");
                nomeArquivo = (host + "/" + caminho);
            }

            return nomeArquivo;
        }

        /// <summary>
        /// Writes the builder's text to a file named exactly nomeArquivo, without any renaming.
        /// StreamWriter replaces any file of that name and uses its default encoding.
        /// </summary>
        public static string SalvarArquivo(StringBuilder arquivoSB, string path, string nomeArquivo)
        {
            try
            {
                path = HttpContext.Current.Request.MapPath(path);
                if (!Directory.Exists(path))
                    Directory.CreateDirectory(path);

                StreamWriter writer = new StreamWriter(path + @"\" + nomeArquivo);
                writer.Write(arquivoSB);
                writer.Close();

                return nomeArquivo;
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        /// <summary>
        /// Accepts the upload as an image by its extension alone. With width 0, it saves the file
        /// as uploaded; otherwise it writes the result of ImagemHelper.GeraThumbnail for that
        /// width. With nomeArquivoThumbnail, it also saves the original as name_original.ext and
        /// one more image per list entry. Returns the main file's name.
        /// </summary>
        public static string SalvarImagem(HttpPostedFile arquivo, string caminhoArquivo, string nameFile = "", ArrayList nomeArquivoThumbnail = null, ArrayList tamanhoArquivoThumbnail = null, int width = 0)
        {
            try
            {
                // Path.GetFileName drops any folder part included in the posted name.
                string fileName = Path.GetFileName(arquivo.FileName);
                if (string.IsNullOrEmpty(fileName))
                {
                    throw new RegraDeNegocioException("Nenhum arquivo foi encontrado para ser salvo!");
                }
                string extension = Path.GetExtension(fileName).ToLower();

                // Remover os espaços em branco.
                fileName = Regex.Replace(fileName, @"\s", "_");

                // Compares the lower-cased extension exactly, so ".JPG" passes but ".jpe" or
                // ".webp" is rejected.
                String[] formatosPermitidos = new[] { ".gif", ".png", ".jpeg", ".jpg", ".bmp" };
                Boolean extensaoValida = false;
                for (int i = 0; i < formatosPermitidos.Length; i++)
                {
                    if (extension == formatosPermitidos[i])
                    {
                        extensaoValida = true;
                    }
                }
                if (!extensaoValida)
                {
                    throw new RegraDeNegocioException("Extensão do arquivo não permitida! Extensões permitidas: GIF, PNG, JPGE, JPG e BMP.");
                }

                // nameFile replaces the name verbatim, so the extension check above applies to the
                // upload and not to nameFile.
                if (!string.IsNullOrEmpty(nameFile))
                {
                    fileName = nameFile;
                }

                string path = HttpContext.Current.Request.MapPath(caminhoArquivo);
                if (!Directory.Exists(path))
                {
                    Directory.CreateDirectory(path);
                }
                if (width == 0)
                {
                    // Fazer Upload do Arquivo e Salvar a informação na tabela.
                    fileName = SalvarArquivo(arquivo, caminhoArquivo, fileName);
                }
                else
                {
                    // Here the name is used without RetornaNomeArquivo's cleaning, and the file is
                    // joined to the mapped folder with a backslash.
                    ImagemHelper.GeraThumbnail(arquivo.InputStream, string.Format(@"{0}\{1}", path, fileName), width);
                }
                if (nomeArquivoThumbnail != null)
                {
                    // Uses the upload's extension: fileName "foto.png" gives "foto_original.png",
                    // then cleaned by RetornaNomeArquivo since the name has a dot.
                    SalvarArquivo(arquivo, caminhoArquivo, string.Format("{0}_original{1}", Path.GetFileNameWithoutExtension(fileName), extension));
                    // Salvar img Original com nome.
                    Stream original = arquivo.InputStream;
                    // Both lists are read by the same index, so tamanhoArquivoThumbnail needs at
                    // least as many entries as nomeArquivoThumbnail. Each size goes through
                    // ConversorHelper.Int.
                    for (int i = 0; i <= nomeArquivoThumbnail.Count - 1; i++)
                    {
                        ImagemHelper.GeraThumbnail(original, string.Format(@"{0}\{1}", path, nomeArquivoThumbnail[i]), Evvavex.Util.ConversorHelper.Int(tamanhoArquivoThumbnail[i]));
                    }
                }

                return fileName;
            }
            catch (RegraDeNegocioException ex)
            {
                throw ex;
            }
            catch (Exception ex)
            {
                // Any other failure becomes a RegraDeNegocioException with the same message.
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        /// <summary>
        /// Builds the stored file name. If the second argument is empty or has no dot, name and
        /// extension come from nomeArquivo, and the second argument is appended after "_".
        /// Otherwise the second argument is the full name and nomeArquivo is ignored. Example: ("My
        /// File.v1.PDF", "abc") gives "My File.v1" and ".pdf", then "My_File.v1", then
        /// TextoHelper.RemoveAcentos, then "My_File_v1", and finally "My_File_v1_abc.pdf".
        /// </summary>
        private static string RetornaNomeArquivo(string nomeArquivo, string nomeArquivoContinuacao)
        {
            string filaName = string.Empty;
            string extension = string.Empty;

            if (string.IsNullOrEmpty(nomeArquivoContinuacao) || !nomeArquivoContinuacao.Contains("."))
            {
                filaName = Path.GetFileNameWithoutExtension(nomeArquivo);
                extension = Path.GetExtension(nomeArquivo).ToLower();
            }
            else
            {
                filaName = Path.GetFileNameWithoutExtension(nomeArquivoContinuacao);
                extension = Path.GetExtension(nomeArquivoContinuacao).ToLower();
            }

            #region trata o nome do arquivo

            //substituindo espaços na string
            filaName = Regex.Replace(filaName, @"\s", "_");

            //removendo acentos no nome do arquivo
            filaName = TextoHelper.RemoveAcentos(filaName);

            //subistituindo '.' para '_'
            filaName = filaName.Replace(".", "_");

            #endregion

            //nome arquivo + contador
            if (!string.IsNullOrEmpty(nomeArquivoContinuacao) && !nomeArquivoContinuacao.Contains("."))
                filaName = string.Format("{0}_{1}{2}", filaName, nomeArquivoContinuacao, extension);
            else
                filaName = string.Format("{0}{1}", filaName, extension);

            return filaName;
        }

        /// <summary>
        /// Deletes nomeArquivo inside the mapped folder if present; a missing file is not an error.
        /// Folder and name are joined with no separator, so the mapped folder must end with one.
        /// </summary>
        public static void DeletarArquivo(string path, string nomeArquivo, HttpContext contexto = null)
        {
            try
            {
                // Lets callers supply a context when HttpContext.Current is not set, as on threads
                // outside a request.
                if (contexto == null)
                    contexto = HttpContext.Current;

                path = contexto.Request.MapPath(path);
                nomeArquivo = string.Format(@"{0}{1}", path, nomeArquivo);

                if (File.Exists(nomeArquivo))
                    File.Delete(nomeArquivo);
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        /// <summary>
        /// The file at a virtual path that holds folder and name together, deleted as the form above.
        /// </summary>
        public static void DeletarArquivo(string caminho)
        {
            // Splits just after the last "/": "~/Upload/a.png" gives "~/Upload/" and "a.png". With
            // no slash, the index is 0, so the folder is empty and the whole string is the name.
            int barra = caminho.LastIndexOf('/') + 1;
            DeletarArquivo(caminho.Substring(0, barra), caminho.Substring(barra));
        }

        /// <summary>
        /// Works on physical paths with backslashes. The destination folder is the destination with
        /// "\" plus its last segment removed: "C:\x\y\a.txt" gives "C:\x\y".
        /// </summary>
        public static void MoverArquivo(string caminhoOrigem, string caminhoDestino)
        {
            try
            {
                //Criar Diretório de destino caso não exista.
                string caminhoDestinoDir = caminhoDestino.Replace(string.Format(@"\{0}", caminhoDestino.Split('\\').Last()), "");
                if (!Directory.Exists(caminhoDestinoDir))
                {
                    Directory.CreateDirectory(caminhoDestinoDir);
                }

                // File.Move throws when the destination exists, so an existing one is deleted
                // first, making the move an overwrite.
                if (File.Exists(caminhoDestino))
                {
                    File.Delete(caminhoDestino);
                    File.Move(caminhoOrigem, caminhoDestino);
                }
                else
                    File.Move(caminhoOrigem, caminhoDestino);
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }
        /// <summary>
        /// Uses the same folder derivation as MoverArquivo. File.Copy is called without the
        /// overwrite flag, so an existing destination throws and surfaces as
        /// RegraDeNegocioException.
        /// </summary>
        public static void CopiarArquivo(string caminhoOrigem, string caminhoDestino)
        {
            try
            {
                //Criar Diretório de destino caso não exista.
                string caminhoDestinoDir = caminhoDestino.Replace(string.Format(@"\{0}", caminhoDestino.Split('\\').Last()), "");
                if (!Directory.Exists(caminhoDestinoDir))
                {
                    Directory.CreateDirectory(caminhoDestinoDir);
                }

                File.Copy(caminhoOrigem, caminhoDestino);
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        /// <summary>
        /// Maps the lower-cased extension to icon CSS classes and appends classFonte. Unknown or
        /// missing extensions get the generic text-file icon. Example: "Relatorio.XLSX" gives
        /// "fa-regular fa-file-excel font-22".
        /// </summary>
        public static string RetornaIconeArquivo(string nomeArquivo, string classFonte = "font-22")
        {
            string classIcon = string.Empty;
            string extension = Path.GetExtension(nomeArquivo).ToLower();

            switch (extension)
            {
                case ".doc":
                case ".docx":
                    classIcon = "fa-regular fa-file-word";
                    break;
                case ".xls":
                case ".xlsx":
                    classIcon = "fa-regular fa-file-excel";
                    break;
                case ".ppt":
                case ".pptx":
                    classIcon = "fa-regular fa-file-powerpoint";
                    break;
                case ".pdf":
                    classIcon = "fa-regular fa-file-pdf";
                    break;
                case ".xml":
                case ".html":
                    classIcon = "fa-regular fa-file-code";
                    break;
                case ".png":
                case ".jpeg":
                case ".jpg":
                case ".gif":
                case ".bmp":
                    classIcon = "fa-regular fa-file-image";
                    break;
                case ".avi":
                case ".mpg":
                case ".wmv":
                case ".mov":
                case ".mpeg":
                case ".mp4":
                    classIcon = "fa-regular fa-file-video";
                    break;
                case ".mp3":
                case ".wav":
                case ".mid":
                    classIcon = "fa-regular fa-file-audio";
                    break;
                case ".zip":
                case ".rar":
                case ".7z":
                    classIcon = "fa-regular fa-file-zipper";
                    break;
                default:
                    classIcon = "fa-regular fa-file-lines";
                    break;
            }

            return string.Format("{0} {1}", classIcon, classFonte);
        }

        /// <summary>
        /// Opens a file from disk by emitting startup script through JavaScriptHelper. Renderable
        /// extensions are opened by URL in a window named after the extension, e.g. "PDF". Other
        /// files are put in Session as a FileInfo, and the page is sent to RL_Visualizacao.aspx
        /// with that key.
        /// </summary>
        public static void AbreBaixaArquivo(string path, string nomeArquivo, FileInfo file = null)
        {
            try
            {
                string fileName = string.Empty;
                // fileName is the URL form used for direct opening; the disk lookup below maps
                // path separately and joins with a backslash.
                if (string.IsNullOrEmpty(path))
                    fileName = nomeArquivo;
                else
                    fileName = string.Format("{0}/{1}", path, nomeArquivo);

                // A supplied FileInfo skips the mapping, but the direct-open URL is still built
                // from path and nomeArquivo, so both must name the same file.
                if (file == null)
                {
                    path = HttpContext.Current.Request.MapPath(path);
                    file = new FileInfo(string.Format(@"{0}\{1}", path, nomeArquivo));
                }

                if (file.Exists)
                {
                    if (ExtensaoRenderizadaPeloNavegador(file.Extension.ToLower()))
                    {
                        fileName = UrlHelper.EscapeDataString(fileName);
                        // Apostrophes are backslash-escaped so they cannot end the single-quoted
                        // argument of window.open.
                        fileName = fileName.Replace("'", @"\'");
                        string scriptStartUp = string.Format("window.open('{0}', '{1}');", UrlHelper.ResolveUrl(fileName, null), file.Extension.Replace(".", string.Empty).ToUpper());
                        JavaScriptHelper.ExecutaScript(scriptStartUp, false, true);
                    }
                    else
                    {
                        //Mapeando uma variável Sessão para passagem do objeto File para página de Download
                        int aleatorio = new Random().Next();
                        string guid = Guid.NewGuid().ToString();

                        int aleatorio2 = new Random().Next();
                        // The key is a new GUID followed by a random integer; it travels in the
                        // DownloadFile query parameter.
                        string sessionGUID = guid + aleatorio2;

                        HttpContext.Current.Session.Add(sessionGUID, file);

                        // The calling page's app-relative path, without "~/", is sent as Pagina.
                        string pagina = HttpContext.Current.Request.AppRelativeCurrentExecutionFilePath.Replace("~/", "");
                        string redirect = VirtualPathUtility.ToAbsolute(@"~/RL_Visualizacao.aspx?Pagina=" + pagina + @"&DownloadFile=" + sessionGUID);

                        redirect = string.Format("window.location.href='{0}';", redirect);
                        JavaScriptHelper.ExecutaScript(redirect, false, true);
                    }
                }
                else
                {
                    throw new RegraDeNegocioException("Arquivo não encontrado em disco.");
                }
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        /// <summary>
        /// Always goes through the viewer page in a new tab, with the bytes in Session. The query
        /// carries the escaped name in FileName and forcarBaixarArquivo formatted as "True" or
        /// "False".
        /// </summary>
        public static void AbreBaixaArquivo(byte[] arquivoBytes, string arquivoNomeComExtensao, bool forcarBaixarArquivo = false)
        {
            try
            {
                // Null is reported as a missing file; an empty array is still sent.
                if (arquivoBytes != null)
                {
                    //Mapeando uma variável Sessão para passagem do objeto File para página de Download
                    int aleatorio = new Random().Next();
                    string guid = Guid.NewGuid().ToString();

                    int aleatorio2 = new Random().Next();
                    string sessionGUID = guid + aleatorio2;

                    HttpContext.Current.Session.Add(sessionGUID, arquivoBytes);

                    string pagina = HttpContext.Current.Request.AppRelativeCurrentExecutionFilePath.Replace("~/", "");
                    // Apostrophes are sent as %27 so they cannot close the quoted string in the
                    // script below.
                    string redirect = VirtualPathUtility.ToAbsolute(string.Format(@"~/RL_Visualizacao.aspx?Pagina={0}&DownloadFileBytes={1}&FileName={2}&ForcarBaixarArquivo={3}", pagina, sessionGUID, Uri.EscapeDataString(arquivoNomeComExtensao).Replace("'", "%27"), forcarBaixarArquivo));

                    redirect = string.Format("window.open('{0}', '_blank');", redirect);
                    JavaScriptHelper.ExecutaScript(redirect, false, true);
                }
                else
                {
                    throw new RegraDeNegocioException("Arquivo não encontrado.");
                }
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message);
            }
        }

        /// <summary>Converte um array de bytes para Tuple&lt;string, string&gt;, onde a string[0] é a extensão do bytes
        /// e a string[1] e mimeType
        /// </summary>
        public static Tuple<string, string> RetornaExtensaoMimeType(byte[] arquivo)
        {
            var inspector = new ContentInspectorBuilder()
            {
                // Pass in a definitions collection
                Definitions = MimeDetective.Definitions.Default.All()
            }.Build();
            var inspection = inspector.Inspect(arquivo);

            var retorno = (Tuple<string, string>)null;

            //Tratamento para arquivos xls antigos
            if (inspection.Length == 0)
                retorno = RetornaExtensaoXLS(arquivo);
            if (inspection.Length == 0
                && CSVHelper.VerificaArquivoCSV(arquivo))
                retorno = new Tuple<string, string>("csv", "text/csv");

            if (retorno != null)
                return retorno;

            return inspection.Length == 0 ? new Tuple<string, string>("", "") : new Tuple<string, string>(inspection.ByFileExtension()[0].Extension, inspection.ByMimeType()[0].MimeType);
        }
        /// <summary>
        /// The file extensions (with the dot) a browser shows by itself, each with the MIME type to
        /// send it with; other files are offered as downloads.
        /// </summary>
        public static Dictionary<string, string> RetornaExtensoesRenderizadasPeloNavegador()
        {
            return new Dictionary<string, string>
            {
                { ".pdf", "application/pdf" },
                { ".txt", "text/plain" },
                { ".htm", "text/html" },
                { ".html", "text/html" },
                { ".xml", "text/xml" },
                { ".jpg", "image/jpeg" },
                { ".jpeg", "image/jpeg" },
                { ".png", "image/png" },
                { ".gif", "image/gif" },
                { ".bmp", "image/bmp" },
                { ".svg", "image/svg+xml" },
                { ".webp", "image/webp" },
                { ".mp3", "audio/mpeg" },
                { ".mp4", "video/mp4" }
            };
        }

        /// <summary>
        /// Whether the browser shows a file of this extension (with the dot, in lower case) by itself.
        /// </summary>
        public static bool ExtensaoRenderizadaPeloNavegador(string extensao)
        {
            // Dictionary lookup is case-sensitive, so callers pass the extension lower-cased with
            // its dot, as AbreBaixaArquivo does.
            return RetornaExtensoesRenderizadasPeloNavegador().ContainsKey(extensao);
        }

        /// <summary>
        /// Compares the file's leading bytes with each signature in the table. Returns "xls" with
        /// its MIME type on the first match, or null. Take stops at the array's end, so a file
        /// shorter than a signature never matches.
        /// </summary>
        private static Tuple<string, string> RetornaExtensaoXLS(byte[] arquivo)
        {
            var byteFiles = new Dictionary<byte[], string>()
            {
                //File type	          HEX Signature
                {new byte[]{ 208, 207, 17, 224, 161, 177, 26, 225 }, "application/vnd.ms-excel"} //xls
            };

            foreach (var file in byteFiles)
            {
                if (arquivo.Take(file.Key.Length).SequenceEqual(file.Key))
                        return new Tuple<string, string>("xls", file.Value);
            }
            return null;
        }

        /// <summary>
        /// Copies files first, then recurses into each subfolder. sobrepor goes to CopyTo, so with
        /// false an existing destination file throws IOException, which is not wrapped. A missing
        /// source throws before anything is created.
        /// </summary>
        public static void CopiarDiretorio(string caminhoFonte, string caminhoDestino, bool sobrepor)
        {
            DirectoryInfo diretorioFonte = new DirectoryInfo(caminhoFonte);
            DirectoryInfo diretorioDestino = new DirectoryInfo(caminhoDestino);

            // Check if the source directory exists
            if (!diretorioFonte.Exists)
            {
                throw new RegraDeNegocioException("O diretório de origem não foi encontrado: " + diretorioFonte.FullName);
            }

            // Create the destination directory
            if (!diretorioDestino.Exists)
            {
                diretorioDestino.Create();
            }

            // Copy files from source to destination
            foreach (FileInfo arquivo in diretorioFonte.GetFiles())
            {
                string caminhoDestinoArquivo = Path.Combine(diretorioDestino.FullName, arquivo.Name);
                arquivo.CopyTo(caminhoDestinoArquivo, sobrepor);
            }

            // Copy subdirectories from source to destination recursively
            foreach (DirectoryInfo subDiretorio in diretorioFonte.GetDirectories())
            {
                string caminhoDestinoSubDiretorio = Path.Combine(diretorioDestino.FullName, subDiretorio.Name);
                CopiarDiretorio(subDiretorio.FullName, caminhoDestinoSubDiretorio, sobrepor);
            }
        }

        // Classe Auxilizar
        public class Arquivo
        {
            public string Descricao { get; set; }
            public string Extensao { get; set; }
            public DateTime Data { get; set; }
            public HttpPostedFile ArquivoPostado { get; set; }
            private byte[] _ArquivoPostadoBytes { get; set; }
            /// <summary>
            /// With a posted file attached, the getter reads the whole upload stream on every
            /// access and ignores the stored array. The set value is returned only when
            /// ArquivoPostado is null.
            /// </summary>
            public byte[] ArquivoPostadoBytes
            {
                get
                {
                    if (ArquivoPostado != null)
                    {
                        Stream stream = ArquivoPostado.InputStream;
                        // Rewinds because earlier reads may have left the stream at its end.
                        stream.Position = 0;
                        BinaryReader binaryReader = new BinaryReader(stream);
                        // The cast to Int32 limits this to streams shorter than 2 GB.
                        return binaryReader.ReadBytes((Int32)stream.Length);
                    }
                    else
                    { return _ArquivoPostadoBytes; }
                }
                set
                {
                    _ArquivoPostadoBytes = value;
                }
            }
        }

        /// <summary>
        /// True while another program still holds the file open (it cannot be opened alone).
        /// </summary>
        public static bool ArquivoSendoUsado(FileInfo arquivo)
        {
            // Opening with FileShare.None fails while any other handle is open, including one in
            // this process. A missing file raises FileNotFoundException, an IOException, so it
            // also reports true.
            try
            {
                using (arquivo.Open(FileMode.Open, FileAccess.Read, FileShare.None)) { }
                return false;
            }
            catch (IOException)
            {
                return true;
            }
        }
    }
}
