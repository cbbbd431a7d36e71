/*
 * Prepares report output in one request and hands it to another. Content is produced in one of
 * several ways: ReportViewer LocalReport rendering, HTML turned into PDF by iTextSharp, HTML
 * wrapped as a Word document, or text passed through unchanged. It is stored under a fresh key in
 * Session state, or in Application state when a client code is set. A URL to RL_Visualizacao.aspx
 * carrying that key is then built for the viewer side to read and remove. The fluent as... methods
 * set fields before Gerar is called, and ExecutarScript uses them to decide whether the URL is
 * returned as a link, returned as a window.open script, or registered on the page or UpdatePanel.
 */
using System;
using System.IO;
using System.Linq;
using System.Web;
using System.Web.UI;
using Evvavex.Util;
using iTextSharp.text;
using iTextSharp.text.pdf;
using Microsoft.Reporting.WebForms;

namespace Jalritor.Util.Report
{
    [Serializable]
    public class GerarReport
    {
        /// <summary>
        /// When set, scripts are registered on this panel instead of the current Page. Its absence
        /// also makes the rendering overload switch to returning the script.
        /// </summary>
        private UpdatePanel upp = null;
        /// <summary>
        /// When true, the URL replaces the current page through window.location.href instead of
        /// opening a new window.
        /// </summary>
        bool AbrirNaPaginaLocal;

        public HttpContext contexto;

        public GerarReport(UpdatePanel upp = null)
        {
            if (upp != null)
                this.upp = upp;

            AbrirNaPaginaLocal = false;
        }

        public GerarReport asAbrirNaPaginaLocal()
        {
            AbrirNaPaginaLocal = true;

            return this;
        }

        /// <summary>
        /// Makes ExecutarScript return a window.open statement instead of registering it. In popup
        /// mode it is checked before retornaLink, so it wins if both are set.
        /// </summary>
        public GerarReport asRetornaScript()
        {
            retornaScript = true;
            return this;
        }

        /// <summary>
        /// Makes ExecutarScript return the bare URL, but only in popup mode and only when
        /// retornaScript is not set.
        /// </summary>
        public GerarReport asRetornaLink()
        {
            retornaLink = true;

            return this;
        }

        /// <summary>
        /// The values are appended to the URL as MimeType and Extension. The ReportViewer rendering
        /// overload overwrites both with the renderer's own outputs.
        /// </summary>
        public GerarReport asAbrirReportAppDomain(string mimeType, string extension)
        {
            _mimeType = mimeType;
            _extension = extension;

            return this;
        }

        /// <summary>
        /// A positive code moves storage to Application state, suffixes the storage key with the
        /// code and adds Application=1 to the URL; zero or negative throws.
        /// </summary>
        public GerarReport asUsingApplication(int codigoCliente)
        {
            if (codigoCliente <= 0)
                throw new Exception("Código do cliente informado é inválido.");

            CodigoCliente = codigoCliente;

            return this;
        }

        int CodigoCliente = 0;
        bool retornaScript = false;
        bool retornaLink = false;
        string _mimeType;
        string _extension;

        /// <summary>
        /// Builds the StreamPDF link. The viewer side casts the stored value to MemoryStream, so
        /// only that type fits this path.
        /// </summary>
        public string Gerar(MemoryStream memoryStream)
        {
            string sessionID = GerarSession(memoryStream);
            string script = string.Format("StreamPDF={0}", sessionID);

            return ExecutarScript(script);
        }

        public void Gerar(Microsoft.Reporting.WebForms.ReportViewer rptViewer, ModoImpressao ModoImpressao)
        {
            Gerar(rptViewer, ModoImpressao, OrientacaoImpressao.PADRAO);
        }

        public void Gerar(Microsoft.Reporting.WebForms.ReportViewer rptViewer, ModoImpressao ModoImpressao, OrientacaoImpressao OrientacaoImpressao)
        {
            // Computed before rendering because the inner overload sets retornaScript to true when
            // there is no panel. With no panel and neither flag set beforehand, the returned
            // window.open script is registered here, and retornaScript is reset afterwards.
            bool registrar = upp == null && !retornaScript && !retornaLink;
            string script = Gerar(rptViewer, ModoImpressao, OrientacaoImpressao, 0, 0);
            if (registrar)
            {
                retornaScript = false;
                // Registers only when the handler is a Page; otherwise the script is dropped.
                if (HttpContext.Current.Handler is Page pagina)
                    ScriptManager.RegisterStartupScript(pagina, typeof(Page), "script_" + Guid.NewGuid().ToString(), script, true);
            }
        }

        /// <summary>
        /// Maps the print mode to a renderer format name, with PDF as the default, and builds
        /// DeviceInfo XML for the page size. A positive Width or Height in centimetres overrides
        /// that dimension of the orientation's 21 by 29.7 size. When nothing is set, null is passed
        /// so the report's own page settings apply.
        /// </summary>
        public string Gerar(Microsoft.Reporting.WebForms.ReportViewer rptViewer, ModoImpressao ModoImpressao, OrientacaoImpressao OrientacaoImpressao, decimal Width, decimal Height)
        {
            string formato = "PDF";
            if (ModoImpressao == ModoImpressao.EXCEL)
                formato = "EXCELOPENXML";
            else if (ModoImpressao == ModoImpressao.WORD)
                formato = "Word";
            else if (ModoImpressao == ModoImpressao.IMAGEM)
                formato = "IMAGE";

            string mimeType = string.Empty;
            string encoding = string.Empty;
            string extension = string.Empty;
            Warning[] warnings = null;
            string[] streams = null;
            string deviceInfo = null;

            bool usarPaginaSelecionada = false;

            deviceInfo = "<DeviceInfo>";

            if (Width > 0)
            {
                usarPaginaSelecionada = true;
                // Any comma decimal separator is replaced with a dot so the XML reads like
                // "21.50cm".
                deviceInfo += string.Format("<PageWidth>{0}cm</PageWidth>", Evvavex.Util.FormatHelper.Valor(Width, 2, 2).Replace(",", "."));
            }
            else
            {
                switch (OrientacaoImpressao)
                {
                    case OrientacaoImpressao.RETRATO:
                        usarPaginaSelecionada = true;
                        deviceInfo += string.Format("<PageWidth>21cm</PageWidth>");
                        break;
                    case OrientacaoImpressao.PAISAGEM:
                        usarPaginaSelecionada = true;
                        deviceInfo += string.Format("<PageWidth>29.7cm</PageWidth>");
                        break;
                    default:
                        break;
                }
            }

            if (Height > 0)
            {
                usarPaginaSelecionada = true;
                deviceInfo += string.Format("<PageHeight>{0}cm</PageHeight>", Evvavex.Util.FormatHelper.Valor(Height, 2, 2).Replace(",", "."));
            }
            else
            {
                switch (OrientacaoImpressao)
                {
                    case OrientacaoImpressao.RETRATO:
                        usarPaginaSelecionada = true;
                        deviceInfo += string.Format("<PageHeight>29.7cm</PageHeight>");
                        break;
                    case OrientacaoImpressao.PAISAGEM:
                        usarPaginaSelecionada = true;
                        deviceInfo += string.Format("<PageHeight>21cm</PageHeight>");
                        break;
                    default:
                        break;
                }
            }

            deviceInfo += "</DeviceInfo>";

            // Render also outputs the MIME type and extension; they are kept in the fields so the
            // link carries them to the viewer.
            byte[] bytes = rptViewer.LocalReport.Render
           (formato, usarPaginaSelecionada ? deviceInfo : null, out mimeType, out encoding, out extension, out streams, out warnings);

            _extension = extension;
            _mimeType = mimeType;

            // Without a panel, ExecutarScript returns the window.open script instead of
            // registering it, and the void overload registers it.
            if (upp == null)
                retornaScript = true;

            return Gerar(new MemoryStream(bytes));
        }

        /// <summary>
        /// For PDF, the HTML goes through iTextSharp into bytes. For WORD, it is wrapped in an
        /// Office-namespaced HTML document with page size and margins. The other listed formats
        /// pass the string unchanged.
        /// </summary>
        public void Gerar(string obj, Format format, string fileName = "", bool downloadFile = false)
        {
            object report = new object();

            if (format == Format.PDF)
            {
                report = GerarBytesReport(obj, format);
            }
            else if (format == Format.WORD)
            {
                var strHTML = "<html xmlns:o=\"urn:schemas-microsoft-com:office:office\" ";
                strHTML += "xmlns:w=\"urn:schemas-microsoft-com:office:word\" ";
                strHTML += "xmlns=\"http://www.w3.org/TR/REC-html40\"> ";
                strHTML += "<head><title>ExportarWord</title>";
                strHTML += "<!--[if gte mso 9]><xml><w:WordDocument><w:View>Print</w:View><w:Zoom>100</w:Zoom>";
                strHTML += "<w:DoNotOptimizeForBrowser/></w:WordDocument></xml><![endif]-->";
                strHTML += "<style> @page Section1 {size:8.5in 11.0in;";
                strHTML += "margin: 1.2cm 1.2cm 1.2cm 1.2cm ; ";
                strHTML += "} ";
                strHTML += "div.Section1 {page:Section1;} ";
                strHTML += "--></style></head> ";
                strHTML = strHTML + "<body><div class=Section1>" + obj + "</div></body></html>";

                report = strHTML;
            }
            else if (format == Format.TXT || format == Format.HTML || format == Format.CSV || format == Format.CRM || format == Format.REM || format == Format.RDLC || format == Format.PFX || format == Format.EXCEL)
            {
                report = obj;
            }

            // Turned into a whole query fragment or left empty, so the format string below either
            // includes FileName or omits it.
            if (!string.IsNullOrEmpty(fileName))
                fileName = string.Format("&FileName={0}", fileName);

            string sessionID = GerarSession(report);
            // For key k, Format.PDF, name "rel" and downloadFile true, this gives
            // "ExportReport=k&Format=PDF&FileName=rel&DownloadFile=True"; the enum is written by
            // name.
            string script = string.Format("ExportReport={0}&Format={1}{2}&DownloadFile={3}", sessionID, format, fileName, downloadFile);
            ExecutarScript(script);
        }

        /// <summary>
        /// Builds the viewer URL from the current page path, the fixed UtilizarReportDominio flag
        /// and the given query, then returns it or registers script according to the mode fields.
        /// After registering in popup mode, the returned value is the unchanged query fragment.
        /// </summary>
        private string ExecutarScript(string script)
        {
            string nameKey = string.Format("{0}{1}", Guid.NewGuid().ToString(), new Random().Next());
            string link = string.Empty;
            if (!string.IsNullOrEmpty(script))
            {
                // Strips the app-relative prefix, so "~/Modulo/Tela.aspx" is passed as
                // Pagina=Modulo/Tela.aspx.
                string pagina = HttpContext.Current.Request.AppRelativeCurrentExecutionFilePath.Replace("~/", "");
                link = Jalritor.Util.UI.UrlHelper.ResolveUrl("~/RL_Visualizacao.aspx?Pagina=" + pagina + "&UtilizarReportDominio=True&" + script);

                if (CodigoCliente > 0)
                    link = string.Format("{0}&Application=1", link);

                if (!string.IsNullOrWhiteSpace(_mimeType))
                    link = string.Format("{0}&MimeType={1}", link, _mimeType);

                if (!string.IsNullOrWhiteSpace(_extension))
                    link = string.Format("{0}&Extension={1}", link, _extension);
            }

            if (!AbrirNaPaginaLocal)
            {
                if (retornaScript)
                    return string.Format("window.open('{0}', '_blank');", link);
                else if (retornaLink)
                    return link;

                // Registered as a client script block on the panel, or on the Page when there is
                // none; the 'popup' feature asks the browser for a separate window.
                ScriptManager.RegisterClientScriptBlock(upp ?? (Control)(HttpContext.Current.Handler as Page), typeof(Page), "script_" + nameKey,
                         string.Format("window.open('{0}', '_blank', 'popup');", link), true);
            }
            else
            {
                // In local-page mode the flags only decide whether to register; the navigation
                // script is returned either way, so retornaLink does not yield a bare URL here.
                script = string.Format("window.location.href='{0}';", link);
                if (!retornaScript && !retornaLink)
                    ScriptManager.RegisterStartupScript(upp ?? (Control)(HttpContext.Current.Handler as Page), typeof(Page), string.Format("script_{0}", nameKey), script, true);
            }
            return script;
        }

        /// <summary>
        /// The key is the class name, an underscore, a GUID and a random number. With a client code
        /// it gains "_" plus the code and is stored in Application state, which all users share;
        /// otherwise it goes to the current user's Session.
        /// </summary>
        private string GerarSession(object value)
        {
            string key = Guid.NewGuid().ToString();
            int random = new Random().Next();
            string nmiddleDataSource = string.Format("{0}{1}", key, random);
            string sessionNameBytes = string.Format("{0}_{1}", GetType().Name, nmiddleDataSource);

            if (CodigoCliente > 0)
            {
                sessionNameBytes = string.Format("{0}_{1}", sessionNameBytes, CodigoCliente);
                HttpContext.Current.Application[sessionNameBytes] = value;
            }
            else
            {
                HttpContext.Current.Session[sessionNameBytes] = value;
            }

            return sessionNameBytes;
        }

        /// <summary>
        /// Only PDF produces content; any other format returns the empty array of the fresh stream.
        /// </summary>
        public byte[] GerarBytesReport(string texto, Format formato)
        {
            MemoryStream ms = new MemoryStream();

            if (formato == Format.PDF)
                ms = GerarMemoryStreamReport(texto);

            return ms.ToArray();
        }


        /// <summary>
        /// The writer is attached to the stream before Open, and Close finishes the PDF. Callers
        /// read the result with ToArray, which returns the whole buffer regardless of position.
        /// </summary>
        public MemoryStream GerarMemoryStreamReport(string texto)
        {
            var doc = new Document();
            MemoryStream memoryStream = new MemoryStream();

            PdfWriter.GetInstance(doc, memoryStream);

            doc.Open();

            // The subclass adds image, page-break and horizontal-rule handling on top of the base
            // HTML parsing.
            HTMLWorkerExtended parser = new HTMLWorkerExtended(doc);
            parser.Parse(new StringReader(texto));

            doc.Close();
            return memoryStream;
        }

        /// <summary>
        /// Exceptions with the HResult value checked here get a time-limit prefix. One level of
        /// inner exception message is appended after " - ".
        /// </summary>
        public string RetornaErro(Exception ex)
        {
            string str = string.Empty;
            if (ex.HResult == -2146233077)
            {
                str = "Não foi possível gerar o relatório pois excedeu o tempo limite - " + ex.Message;
            }
            else
            {
                str = ex.Message;
            }
            if (ex.InnerException != null)
                str = str + " - " + ex.InnerException.Message;
            return str;
        }

        /// <summary>
        /// Members are written into the ExportReport URL by name and converted back on the viewer
        /// side, which maps each one to a MIME type and extension.
        /// </summary>
        public enum Format
        {
            PDF = 0,
            WORD = 1,
            TXT = 2,
            HTML = 3,
            CSV = 4,
            CRM = 5,
            REM = 6,
            RDLC = 7,
            PFX = 8,
            EXCEL = 9
        }
    }
}
