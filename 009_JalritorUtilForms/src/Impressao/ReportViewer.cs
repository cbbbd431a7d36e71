using System;
using System.Diagnostics;
using System.IO;

namespace Jalritor.Util.Forms.Impressao
{
    /// <summary>
    /// Shows a document the server rendered as PDF: it is written to a temporary file and opened
    /// with the program the system has for PDF files.
    /// </summary>
    public class ReportViewer
    {
        /// <summary>
        /// The file the last call wrote.
        /// </summary>
        public string CaminhoArquivo { get; private set; }

        public void Gerar(byte[] pdf)
        {
            if (pdf == null || pdf.Length == 0)
                throw new ArgumentException("Documento não gerado.", nameof(pdf));

            CaminhoArquivo = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".pdf");
            File.WriteAllBytes(CaminhoArquivo, pdf);
            Process.Start(new ProcessStartInfo(CaminhoArquivo) { UseShellExecute = true });
        }
    }
}
