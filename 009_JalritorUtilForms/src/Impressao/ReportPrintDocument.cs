/*
 * Turns a LocalReport into printed pages without a viewer. OnBeginPrint renders the report once as
 * text, splits it into lines and gathers every byte array in its data sources that decodes as an
 * image. OnPrintPage draws as many lines as fit between the margins, wrapping long ones, and after
 * the last line draws the images scaled to the page width. OnEndPrint disposes the images. The
 * line and image cursors live in fields, so each page continues where the previous one stopped,
 * and each Print starts again from a fresh rendering.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Text;
using Microsoft.Reporting.WebForms;

namespace Jalritor.Util.Forms.Impressao
{
    /// <summary>
    /// Prints a report straight to a printer: the LocalReport is rendered as text when printing
    /// starts and its lines are laid out page after page in a monospaced font, a line wider than
    /// the page going on on the next; the images among the report's data (QR codes, logos) follow.
    /// </summary>
    public class ReportPrintDocument : PrintDocument
    {
        private readonly LocalReport report;
        private readonly Font fonte = new Font(FontFamily.GenericMonospace, 8f);
        /// <summary>
        /// Rebuilt on each print, and it grows while printing because OnPrintPage splits over-wide
        /// lines in place.
        /// </summary>
        private List<string> linhas;
        private int proximaLinha;
        private List<Image> imagens;
        private int proximaImagem;

        public ReportPrintDocument(LocalReport report, string impressora)
        {
            this.report = report ?? throw new ArgumentNullException(nameof(report));
            if (!string.IsNullOrEmpty(impressora))
                PrinterSettings.PrinterName = impressora;
        }

        protected override void OnBeginPrint(PrintEventArgs e)
        {
            base.OnBeginPrint(e);
            var texto = Encoding.UTF8.GetString(report.Render("TEXT"));
            // Windows line ends are folded to \n first, so the split leaves no stray \r at the end
            // of each line.
            linhas = new List<string>(texto.Replace("\r\n", "\n").Split('\n'));
            proximaLinha = 0;
            imagens = new List<Image>();
            proximaImagem = 0;
            foreach (var dados in report.DataSources)
            {
                // A DataTable gives its rows and any other enumerable its items; a source that is
                // neither yields nothing.
                var registros = dados.Value is DataTable tabela ? tabela.Rows.Cast<object>() : (dados.Value as IEnumerable)?.Cast<object>() ?? Enumerable.Empty<object>();
                foreach (var registro in registros.Where(r => r != null))
                {
                    // A DataRow gives its column values; any other object gives the values of its
                    // properties.
                    var valores = registro is DataRow linha ? linha.ItemArray
                        : TypeDescriptor.GetProperties(registro).Cast<PropertyDescriptor>().Select(p => p.GetValue(registro));
                    foreach (var bytes in valores.OfType<byte[]>().Where(b => b.Length > 0))
                    {
                        try
                        {
                            // Only non-empty byte arrays are tried, and those that
                            // Image.FromStream rejects with ArgumentException are skipped.
                            imagens.Add(Image.FromStream(new MemoryStream(bytes)));
                        }
                        catch (ArgumentException)
                        {
                            // bytes that are no image
                        }
                    }
                }
            }
        }

        protected override void OnPrintPage(PrintPageEventArgs e)
        {
            base.OnPrintPage(e);
            var area = e.MarginBounds;
            float altura = fonte.GetHeight(e.Graphics);
            float y = area.Top;
            // Columns are estimated from the width of 100 M characters. For example, an area 400
            // wide with the 100 M's measuring 600 gives 400*100/600 = 66 columns. The result is
            // never below 1.
            int colunas = Math.Max(1, (int)(area.Width * 100 / e.Graphics.MeasureString(new string('M', 100), fonte).Width));
            while (proximaLinha < linhas.Count && y + altura <= area.Bottom)
            {
                // A line wider than the page goes on on the next, broken at a space where it has one.
                var linha = linhas[proximaLinha];
                if (linha.Length > colunas)
                {
                    // The break is the last space at or before index colunas. A space at index 0,
                    // or none at all, cuts hard at colunas, so every split shortens the line.
                    int corte = linha.LastIndexOf(' ', colunas);
                    if (corte <= 0) corte = colunas;
                    linhas[proximaLinha] = linha.Substring(0, corte);
                    linhas.Insert(proximaLinha + 1, linha.Substring(corte).TrimStart());
                }
                Pagina.Escrever(e.Graphics, linhas[proximaLinha++], fonte, area.Left, y);
                y += altura;
            }
            // Images start only once every line is out. An image that does not fit below text
            // waits for the next page, but one taller than a whole page is drawn at the top
            // anyway, so printing cannot stall on it.
            while (proximaLinha == linhas.Count && proximaImagem < imagens.Count)
            {
                var imagem = imagens[proximaImagem];
                float escala = imagem.Width > area.Width ? (float)area.Width / imagem.Width : 1f;
                if (y + imagem.Height * escala > area.Bottom && y > area.Top)
                    break;
                e.Graphics.DrawImage(imagem, area.Left, y, imagem.Width * escala, imagem.Height * escala);
                y += imagem.Height * escala;
                proximaImagem++;
            }
            // Another page is requested while any lines or images remain.
            e.HasMorePages = proximaLinha < linhas.Count || proximaImagem < imagens.Count;
        }

        protected override void OnEndPrint(PrintEventArgs e)
        {
            base.OnEndPrint(e);
            imagens.ForEach(i => i.Dispose());
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                fonte.Dispose();
            base.Dispose(disposing);
        }
    }
}
