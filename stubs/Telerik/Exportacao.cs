// Plain stand-in for Telerik.Web.UI's grid and tree list export (a commercial control library that
// no registry serves): the export settings the code sets and an exporter that writes the shown
// rows to the current response. Excel and Word files are written as HTML tables (which both open),
// PDF files through iTextSharp (LGPL port) with the page size, margins and header set; the
// response is flushed, not ended.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using System.Web.UI.WebControls;
using Telerik.Web.UI.ExportInfrastructure;

namespace Telerik.Web.UI
{
    public enum GridExcelExportFormat { Html, ExcelML, Biff, Xlsx }

    public enum TreeListExportMode { Snapshot }

    public enum TreeListGridLines { None, Horizontal, Vertical, Both }

    public class GridPdfPageHeaderFooterCell
    {
        public enum CellTextAlign { Left, Center, Right }

        public string Text { get; set; }
        public CellTextAlign TextAlign { get; set; }
    }

    public class GridPdfPageHeaderFooter
    {
        public GridPdfPageHeaderFooterCell MiddleCell { get; } = new GridPdfPageHeaderFooterCell();
    }

    public class ExportPdfSettings
    {
        public Unit PageHeight { get; set; } = Unit.Pixel(1123);
        public Unit PageWidth { get; set; } = Unit.Pixel(794);
        public Unit PageTopMargin { get; set; }
        public Unit PageBottomMargin { get; set; }
        public Unit PageLeftMargin { get; set; }
        public Unit PageRightMargin { get; set; }
        public bool AllowAdd { get; set; }
        public bool AllowCopy { get; set; }
        public bool AllowModify { get; set; }
        public bool AllowPrinting { get; set; }
    }

    public class GridPdfSettings : ExportPdfSettings
    {
        public enum GridPdfBorderType { NoBorder, AllNodes, HeaderAndBodyRows }

        public enum GridPdfBorderStyle { Solid }

        public GridPdfBorderType BorderType { get; set; }
        public GridPdfBorderStyle BorderStyle { get; set; }
        public Color BorderColor { get; set; }
        public bool ForceTextWrap { get; set; }
        public string DefaultFontFamily { get; set; }
        public GridPdfPageHeaderFooter PageHeader { get; } = new GridPdfPageHeaderFooter();
    }

    public class GridExcelSettings
    {
        public HorizontalAlign DefaultCellAlignment { get; set; }
        public GridExcelExportFormat Format { get; set; }
    }

    public class GridExportSettings
    {
        public bool ExportOnlyData { get; set; }
        public bool IgnorePaging { get; set; }
        public bool OpenInNewWindow { get; set; }
        public bool UseItemStyles { get; set; }
        public string FileName { get; set; } = "RadGridExport";
        public GridExcelSettings Excel { get; } = new GridExcelSettings();
        public GridPdfSettings Pdf { get; } = new GridPdfSettings();
    }

    public class TreeListExpandCollapseCellStyle
    {
        public string ExpandText { get; set; } = "+";
        public string CollapseText { get; set; } = "-";
    }

    public class TreeListExcelSettings
    {
        public TreeListExpandCollapseCellStyle ExpandCollapseCellStyle { get; } = new TreeListExpandCollapseCellStyle();
        public bool ShowGridlines { get; set; }
        public TableItemStyle HeaderStyle { get; } = new TableItemStyle();
    }

    public class TreeListPdfSettings : ExportPdfSettings
    {
        public TreeListExpandCollapseCellStyle ExpandCollapseCellStyle { get; } = new TreeListExpandCollapseCellStyle();
        public TableItemStyle HeaderStyle { get; } = new TableItemStyle();
    }

    public class TreeListExportSettings
    {
        public bool IgnorePaging { get; set; }
        public TreeListExportMode ExportMode { get; set; }
        public bool OpenInNewWindow { get; set; }
        public string FileName { get; set; } = "RadTreeListExport";
        public TreeListExcelSettings Excel { get; } = new TreeListExcelSettings();
        public TreeListPdfSettings Pdf { get; } = new TreeListPdfSettings();
    }

    /// <summary>
    /// Writes a table (header texts and widths, rows of texts) to the current response as the
    /// export of one format.
    /// </summary>
    internal class Exportador
    {
        public List<string> Cabecalhos { get; } = new List<string>();
        public List<double> Larguras { get; } = new List<double>();
        public List<List<string>> Linhas { get; } = new List<List<string>>();
        public TableItemStyle EstiloCabecalho { get; set; } = new TableItemStyle();

        /// <summary>
        /// The text of a record's field; a field the record lacks gives an empty text.
        /// </summary>
        public static string Valor(object registro, string campo)
        {
            if (registro == null || string.IsNullOrEmpty(campo)) return string.Empty;
            if (System.ComponentModel.TypeDescriptor.GetProperties(registro).Find(campo, true) == null && !(registro is System.Data.DataRowView)) return string.Empty;
            return Convert.ToString(System.Web.UI.DataBinder.Eval(registro, campo));
        }

        /// <summary>
        /// The export structure of the table: row 1 the header, then one row a record, and the
        /// same cells by column.
        /// </summary>
        public ExportStructure Estrutura()
        {
            var estrutura = new ExportStructure();
            var tabela = new ExportTable();
            estrutura.Tables.Add(tabela);
            for (int c = 0; c < Cabecalhos.Count; c++)
                tabela.Columns.Add(new ExportColumn { Width = Larguras[c] });

            var todas = new List<List<string>> { Cabecalhos };
            todas.AddRange(Linhas);
            for (int r = 0; r < todas.Count; r++)
            {
                var linha = new ExportRow();
                for (int c = 0; c < Cabecalhos.Count; c++)
                {
                    var celula = new Cell { Text = todas[r][c], ColIndex = c + 1 };
                    if (r == 0)
                    {
                        celula.Style.CopyFrom(EstiloCabecalho);
                        // A header with no size set is shown at the sheet's usual 11 points.
                        if (celula.Style.Font.Size.IsEmpty) celula.Style.Font.Size = FontUnit.Point(11);
                    }
                    linha.Cells.Add(celula);
                    tabela.Columns[c + 1].Cells.Add(celula);
                }
                tabela.Rows.Add(linha);
            }
            return estrutura;
        }

        /// <summary>
        /// The table as HTML, widths and header style taken from the structure.
        /// </summary>
        public static string Html(ExportStructure estrutura, string estilos, bool linhasGrade)
        {
            var tabela = estrutura.Tables[0];
            var html = new StringBuilder();
            html.Append("<html><head><meta http-equiv=\"Content-Type\" content=\"text/html; charset=utf-8\">");
            if (!string.IsNullOrEmpty(estilos)) html.Append("<style>").Append(estilos).Append("</style>");
            html.Append("</head><body><table border=\"").Append(linhasGrade ? 1 : 0).Append("\">");
            html.Append("<colgroup>");
            foreach (var coluna in tabela.Columns)
                html.Append("<col width=\"").Append((int)coluna.Width).Append("\"/>");
            html.Append("</colgroup>");
            int numero = 0;
            foreach (var linha in tabela.Rows)
            {
                string tag = numero++ == 0 ? "th" : "td";
                html.Append("<tr>");
                foreach (var celula in linha.Cells)
                {
                    html.Append('<').Append(tag);
                    var estilo = Estilo(celula.Style, celula.TextWrap);
                    if (estilo.Length > 0) html.Append(" style=\"").Append(estilo).Append('"');
                    html.Append('>').Append((celula.Text ?? string.Empty).Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")).Append("</").Append(tag).Append('>');
                }
                html.Append("</tr>");
            }
            html.Append("</table></body></html>");
            return html.ToString();
        }

        private static string Estilo(TableItemStyle estilo, bool quebraTexto)
        {
            var css = new StringBuilder();
            if (estilo.Font.Bold) css.Append("font-weight:bold;");
            if (!estilo.Font.Size.IsEmpty) css.Append("font-size:").Append(estilo.Font.Size.Unit.ToString()).Append(';');
            if (!estilo.BackColor.IsEmpty) css.Append("background-color:").Append(ColorTranslator.ToHtml(estilo.BackColor)).Append(';');
            if (estilo.VerticalAlign != VerticalAlign.NotSet) css.Append("vertical-align:").Append(estilo.VerticalAlign.ToString().ToLowerInvariant()).Append(';');
            if (quebraTexto) css.Append("white-space:normal;");
            return css.ToString();
        }

        /// <summary>
        /// The table as a PDF of the page size and margins given (in pixels, 96 a inch), a
        /// centred title above it.
        /// </summary>
        public byte[] Pdf(ExportPdfSettings configuracao, string titulo)
        {
            // Every Unit's value is taken as pixels whatever its unit type. A page width set as
            // 210mm is read as 210 px and gives 157.5 points here, whereas Telerik converts
            // millimetres, inches and points to their real size.
            float Pontos(Unit unidade) => (float)(unidade.Value * 72 / 96);
            var pagina = new iTextSharp.text.Rectangle(Pontos(configuracao.PageWidth), Pontos(configuracao.PageHeight));
            using (var saida = new MemoryStream())
            {
                var documento = new iTextSharp.text.Document(pagina, Pontos(configuracao.PageLeftMargin), Pontos(configuracao.PageRightMargin),
                    Pontos(configuracao.PageTopMargin), Pontos(configuracao.PageBottomMargin));
                // No encryption or permissions are set on the writer. The AllowAdd, AllowCopy,
                // AllowModify and AllowPrinting settings therefore put no restriction on this PDF,
                // unlike Telerik's export.
                iTextSharp.text.pdf.PdfWriter.GetInstance(documento, saida);
                documento.Open();
                if (!string.IsNullOrWhiteSpace(titulo))
                {
                    var paragrafo = new iTextSharp.text.Paragraph(WebUtility.HtmlDecode(Regex.Replace(titulo, "<[^>]*>", string.Empty)),
                        iTextSharp.text.FontFactory.GetFont(iTextSharp.text.FontFactory.HELVETICA_BOLD, 14));
                    paragrafo.Alignment = iTextSharp.text.Element.ALIGN_CENTER;
                    documento.Add(paragrafo);
                }
                var tabela = new iTextSharp.text.pdf.PdfPTable(Math.Max(1, Cabecalhos.Count)) { WidthPercentage = 100, HeaderRows = 1 };
                if (Larguras.Count > 0 && Larguras.Sum() > 0)
                    tabela.SetWidths(Larguras.Select(l => (float)Math.Max(l, 1)).ToArray());
                // The table is always Helvetica at 9 points here, bold for the header, and uses
                // iTextSharp's default cell borders. The grid's DefaultFontFamily, BorderType,
                // BorderColor and ForceTextWrap settings play no part in this method, whereas
                // Telerik draws with them.
                var negrito = iTextSharp.text.FontFactory.GetFont(iTextSharp.text.FontFactory.HELVETICA_BOLD, 9);
                var normal = iTextSharp.text.FontFactory.GetFont(iTextSharp.text.FontFactory.HELVETICA, 9);
                foreach (var cabecalho in Cabecalhos)
                {
                    var celula = new iTextSharp.text.pdf.PdfPCell(new iTextSharp.text.Phrase(cabecalho ?? string.Empty, negrito));
                    if (!EstiloCabecalho.BackColor.IsEmpty)
                        celula.BackgroundColor = new iTextSharp.text.BaseColor(EstiloCabecalho.BackColor.R, EstiloCabecalho.BackColor.G, EstiloCabecalho.BackColor.B);
                    tabela.AddCell(celula);
                }
                foreach (var linha in Linhas)
                    foreach (var texto in linha)
                        tabela.AddCell(new iTextSharp.text.pdf.PdfPCell(new iTextSharp.text.Phrase(texto ?? string.Empty, normal)));
                if (Cabecalhos.Count == 0) tabela.AddCell(string.Empty);
                documento.Add(tabela);
                documento.Close();
                return saida.ToArray();
            }
        }

        /// <summary>
        /// Sends the file to the current response (nothing without a request); with
        /// abrirNovaJanela it goes as an attachment.
        /// </summary>
        public static void Enviar(string conteudo, string tipoConteudo, string nomeArquivo, bool abrirNovaJanela)
        {
            var resposta = Resposta(tipoConteudo, nomeArquivo, abrirNovaJanela);
            if (resposta == null) return;
            resposta.Write(conteudo);
            resposta.Flush();
        }

        public static void Enviar(byte[] conteudo, string tipoConteudo, string nomeArquivo, bool abrirNovaJanela)
        {
            var resposta = Resposta(tipoConteudo, nomeArquivo, abrirNovaJanela);
            if (resposta == null) return;
            resposta.BinaryWrite(conteudo);
            resposta.Flush();
        }

        private static HttpResponse Resposta(string tipoConteudo, string nomeArquivo, bool abrirNovaJanela)
        {
            var contexto = HttpContext.Current;
            if (contexto == null) return null;
            var resposta = contexto.Response;
            resposta.Clear();
            resposta.ContentType = tipoConteudo;
            resposta.AddHeader("Content-Disposition", (abrirNovaJanela ? "attachment" : "inline") + "; filename=" + nomeArquivo);
            return resposta;
        }
    }
}
