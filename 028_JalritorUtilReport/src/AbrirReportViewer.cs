/*
 * Serves the second half of a hand-off: an earlier request stores a payload (a MemoryStream, a
 * rendered report as bytes or text, a FileInfo, or a byte array) under a generated key in Session
 * or Application state, and opens a URL whose query string names that key. Abrir reads the query
 * string and picks a branch by which parameter is present. It then fetches the stored item,
 * removes it and writes it to the response. The Application flag is read first because GetSession
 * and RemoveSession use it to choose the store. The GerarImpressao overloads share ResponseStart
 * and ResponseFinish for headers and request completion.
 */
using System;
using System.Data;
using System.Linq;
using System.Web;
using System.IO;
using System.Web.SessionState;
using System.Web.UI;
using Evvavex.Util;
using Jalritor.Util.UI;
using Microsoft.Reporting.WebForms;

namespace Jalritor.Util.Report
{
    public class AbrirReportViewer
    {
        /// <summary>
        /// Only Abrir sets this, and only to true. GetSession and RemoveSession read it to choose
        /// between shared Application state and per-user Session state.
        /// </summary>
        bool isApplicattion = false;

        /// <summary>
        /// Branches in a fixed priority: StreamPDF, then ExportReport, then DownloadFile, then
        /// DownloadFileBytes. When several are present only the first matching one is handled, and
        /// with none of them nothing is written.
        /// </summary>
        public void Abrir()
        {
            // The comparison is exact, so only the string "1" selects Application state; any other
            // value keeps Session.
            if (HttpContext.Current.Request.QueryString["Application"] != null &&
                HttpContext.Current.Request.QueryString["Application"].ToString().Equals("1"))
                isApplicattion = true;

            if (HttpContext.Current.Request.QueryString["StreamPDF"] != null)
            {
                // The StreamPDF value is the storage key, and it also becomes the file name in the
                // Content-Disposition header.
                string urlStreamPDF = HttpContext.Current.Request.QueryString["StreamPDF"];
                // MimeType and Extension fall back to PDF values when the query string omits them.
                string mimeType = HttpContext.Current.Request.QueryString["MimeType"] ?? "application/pdf";
                string extensao = HttpContext.Current.Request.QueryString["Extension"] ?? "pdf";
                // The cast expects a MemoryStream under that key. An absent key returns null, and
                // ToArray then throws.
                MemoryStream memoryStream = (MemoryStream)GetSession(urlStreamPDF);
                // The entry is removed before writing, so each key is served once and a repeated
                // request finds nothing.
                RemoveSession(urlStreamPDF);
                // downloadFile is false here, so the content is sent inline for the browser to
                // display.
                GerarImpressao(urlStreamPDF, memoryStream.ToArray(), mimeType, extensao, false);
            }
            else if (HttpContext.Current.Request.QueryString["ExportReport"] != null)
            {
                string exportReport = HttpContext.Current.Request.QueryString["ExportReport"];
                object report = GetSession(exportReport);
                RemoveSession(exportReport);
                // Format must be present in this branch, since ToString is called on it directly
                // before conversion to GerarReport.Format.
                GerarReport.Format format = EnumHelper.RetornaEnum<GerarReport.Format>(HttpContext.Current.Request.QueryString["Format"].ToString());
                // Without FileName, the storage key itself is used as the file name.
                string nomeArquivo = exportReport;
                if (HttpContext.Current.Request.QueryString["FileName"] != null)
                {
                    nomeArquivo = HttpContext.Current.Request.QueryString["FileName"];
                }

                bool downloadFile = false;
                if (HttpContext.Current.Request.QueryString["DownloadFile"] != null)
                {
                    // Here DownloadFile is only a flag that switches the disposition to
                    // attachment. In the next branch the same parameter carries a storage key
                    // instead, which is why this branch is tested first and returns.
                    downloadFile = ConversorHelper.Bool(HttpContext.Current.Request.QueryString["DownloadFile"]);
                }

                GerarImpressao(report, format, nomeArquivo, downloadFile);
                return;
            }
            else if (HttpContext.Current.Request.QueryString["DownloadFile"] != null)
            {
                string fileInfo = HttpContext.Current.Request.QueryString["DownloadFile"];
                // The stored item is a FileInfo for a file on disk; its Name and Length fill the
                // headers and its FullName is streamed.
                FileInfo file = (FileInfo)GetSession(fileInfo);
                RemoveSession(fileInfo);
                HttpContext.Current.Response.Clear();
                HttpContext.Current.Response.ContentType = "application/octet-stream";
                HttpContext.Current.Response.AddHeader("Content-Disposition", "attachment; filename=\"" + file.Name + "\"");
                HttpContext.Current.Response.AddHeader("Content-Length", file.Length.ToString());
                // Headers go out before WriteFile sends the file, and Response.End then ends the
                // request so nothing else is appended.
                HttpContext.Current.Response.Flush();
                HttpContext.Current.Response.WriteFile(file.FullName);
                HttpContext.Current.Response.End();
            }
            else if (HttpContext.Current.Request.QueryString["DownloadFileBytes"] != null)
            {
                string fileInfo = HttpContext.Current.Request.QueryString["DownloadFileBytes"];
                string nomeArquivo = HttpContext.Current.Request.QueryString["FileName"];
                // FileName is required here. The extension is the last dot-separated part: for
                // "relatorio.final.pdf" the split gives three parts and ".pdf" is looked up; a
                // name with no dot looks up the whole name with a leading dot.
                string[] extensaoArquivo = nomeArquivo.Split('.');
                // Matches the extension against the helper's key/value list of types the browser
                // can render. With no match, FirstOrDefault leaves contentType null.
                string contentType = ArquivosHelper.RetornaExtensoesRenderizadasPeloNavegador().Where(x => x.Key == "." + extensaoArquivo[extensaoArquivo.Length - 1]).Select(x => x.Value).FirstOrDefault();
                string contentDisposition = "inline";

                byte[] data = (byte[])GetSession(fileInfo);
                RemoveSession(fileInfo);

                // Either this flag or an extension with no mapped type switches to a generic
                // binary type sent as an attachment. Otherwise the file opens inline with its
                // mapped type.
                bool ForcarBaixarArquivo = ConversorHelper.Bool(HttpContext.Current.Request.QueryString["ForcarBaixarArquivo"]);
                if (string.IsNullOrWhiteSpace(contentType) || ForcarBaixarArquivo)
                {
                    contentType = "application/octet-stream";
                    contentDisposition = "attachment";
                }
                // Clear the response from any content already added
                HttpContext.Current.Response.Buffer = true;
                HttpContext.Current.Response.Clear();

                HttpContext.Current.Response.ContentType = contentType;
                // Define the download filename and the content disposition
                HttpContext.Current.Response.AddHeader("Content-Disposition", contentDisposition + "; filename=\"" + nomeArquivo + "\"");
                // Define the filesize of the file
                HttpContext.Current.Response.AddHeader("Content-Length", data.Length.ToString());

                // Content-Length was taken from the same array, so the header matches exactly what
                // BinaryWrite sends.
                HttpContext.Current.Response.BinaryWrite(data);

                HttpContext.Current.Response.Flush();
                HttpContext.Current.Response.End();
            }
        }

        /// <summary>
        /// Maps each Format member to an extension and MIME type; any value outside the listed
        /// cases leaves both as empty strings.
        /// </summary>
        private void GerarImpressao(object report, GerarReport.Format format, string fileName, bool downloadFile)
        {
            string mimeType = string.Empty;
            string extensao = string.Empty;
            switch (format)
            {
                case GerarReport.Format.PDF:
                    extensao = "pdf";
                    mimeType = "application/pdf";
                    break;
                case GerarReport.Format.WORD:
                    extensao = "doc";
                    mimeType = "application/vnd.ms-word";
                    break;
                case GerarReport.Format.TXT:
                    extensao = "txt";
                    mimeType = "text/plain";
                    break;
                case GerarReport.Format.HTML:
                    extensao = "html";
                    mimeType = "text/html";
                    break;
                case GerarReport.Format.CSV:
                    extensao = "csv";
                    mimeType = "application/csv";
                    break;
                case GerarReport.Format.CRM:
                    extensao = "CRM";
                    mimeType = "application/crm";
                    break;
                case GerarReport.Format.REM:
                    extensao = "REM";
                    mimeType = "application/rem";
                    break;
                case GerarReport.Format.RDLC:
                    extensao = "RDLC";
                    mimeType = "application/octet-stream";
                    break;
                case GerarReport.Format.PFX:
                    extensao = "pfx";
                    mimeType = "application/x-pkcs12";
                    break;
                case GerarReport.Format.EXCEL:
                    extensao = "xls";
                    mimeType = "application/vnd.ms-excel";
                    break;
                default:
                    break;
            }

            // Dispatches on the runtime type: byte arrays, such as the PDF output from
            // GerarReport, are written raw, and anything else, such as the Word HTML string, goes
            // through Response.Write.
            if (report is byte[])
                GerarImpressao(fileName, (byte[])report, mimeType, extensao, downloadFile);
            else
                GerarImpressao(fileName, report, mimeType, extensao, downloadFile);

        }

        /// <summary>
        /// Public entry for already-rendered bytes; the StreamPDF branch calls it directly with the
        /// MIME type and extension from the query string.
        /// </summary>
        public void GerarImpressao(string fileName, byte[] exportBytes, string mimeType, string extension, bool downloadFile)
        {
            ResponseStart(fileName, mimeType, extension, downloadFile);

            HttpContext.Current.Response.BinaryWrite(exportBytes);

            ResponseFinish();
        }

        private void GerarImpressao(string fileName, object obj, string mimeType, string extension, bool downloadFile)
        {
            ResponseStart(fileName, mimeType, extension, downloadFile);

            // Response.Write on an object writes its string form, so this path suits text
            // payloads.
            HttpContext.Current.Response.Write(obj);

            ResponseFinish();
        }

        private void ResponseStart(string fileName, string mimeType, string extension, bool downloadFile)
        {
            string disposition = "inline";
            if (downloadFile)
                disposition = "attachment";

            HttpContext.Current.Response.Buffer = true;
            HttpContext.Current.Response.Clear();
            HttpContext.Current.Response.ContentType = mimeType;
            // Encoding.Default is the system's default code page under .NET Framework; it applies
            // to text bodies written through Response.Write.
            HttpContext.Current.Response.ContentEncoding = System.Text.Encoding.Default;
            // For example, fileName "Relatorio" with extension "pdf" gives "attachment;
            // filename=Relatorio.pdf". Unlike the DownloadFile branches, the name is not wrapped
            // in quotes here.
            HttpContext.Current.Response.AddHeader("content-disposition", string.Format("{0}; filename={1}.{2}", disposition, fileName, extension));
        }

        private void ResponseFinish()
        {
            // Flushes the written body, then suppresses further output and calls CompleteRequest
            // so the page markup is not appended. This ends the request without the thread abort
            // that Response.End raises.
            HttpContext.Current.Response.Flush();
            HttpContext.Current.Response.SuppressContent = true;
            HttpContext.Current.ApplicationInstance.CompleteRequest();
        }

        /// <summary>
        /// Must target the same store that GetSession read from; both rely on isApplicattion having
        /// been set by Abrir.
        /// </summary>
        private void RemoveSession(string sessionID)
        {
            if (isApplicattion)
                HttpContext.Current.Application.Remove(sessionID);
            else
                HttpContext.Current.Session.Remove(sessionID);
        }

        /// <summary>
        /// Returns null when the key is absent from the chosen store; callers cast the result
        /// directly.
        /// </summary>
        private object GetSession(string sessionID)
        {
            if (isApplicattion)
                return HttpContext.Current.Application[sessionID];
            else
                return HttpContext.Current.Session[sessionID];
        }
    }
}
