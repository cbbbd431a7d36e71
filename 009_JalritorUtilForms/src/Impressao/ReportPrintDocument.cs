using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.Text;
using Microsoft.Reporting.WebForms;

namespace Jalritor.Util.Forms.Impressao
{
    /// <summary>
    /// Prints a report straight to a printer: the LocalReport is rendered as text when printing
    /// starts and its lines are laid out page after page in a monospaced font, a line wider than
    /// the page going on on the next.
    /// </summary>
    public class ReportPrintDocument : PrintDocument
    {
        private readonly LocalReport report;
        private readonly Font fonte = new Font(FontFamily.GenericMonospace, 8f);
        private List<string> linhas;
        private int proximaLinha;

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
            linhas = new List<string>(texto.Replace("\r\n", "\n").Split('\n'));
            proximaLinha = 0;
        }

        protected override void OnPrintPage(PrintPageEventArgs e)
        {
            base.OnPrintPage(e);
            Pagina.Preparar(e);
            var area = e.MarginBounds;
            float altura = fonte.GetHeight(e.Graphics);
            float y = area.Top;
            int colunas = Math.Max(1, (int)(area.Width * 100 / e.Graphics.MeasureString(new string('M', 100), fonte).Width));
            while (proximaLinha < linhas.Count && y + altura <= area.Bottom)
            {
                // A line wider than the page goes on on the next, broken at a space where it has one.
                var linha = linhas[proximaLinha];
                if (linha.Length > colunas)
                {
                    int corte = linha.LastIndexOf(' ', colunas);
                    if (corte <= 0) corte = colunas;
                    linhas[proximaLinha] = linha.Substring(0, corte);
                    linhas.Insert(proximaLinha + 1, linha.Substring(corte).TrimStart());
                }
                e.Graphics.DrawString(linhas[proximaLinha++], fonte, Brushes.Black, area.Left, y);
                y += altura;
            }
            e.HasMorePages = proximaLinha < linhas.Count;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                fonte.Dispose();
            base.Dispose(disposing);
        }
    }
}
