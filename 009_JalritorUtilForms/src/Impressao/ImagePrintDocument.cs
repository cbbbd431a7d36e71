using System;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Text;

namespace Jalritor.Util.Forms.Impressao
{
    /// <summary>
    /// Prints an image (the bytes of a PNG, JPEG or BMP the server rendered) on the named printer,
    /// scaled down to the page's printable width when wider. A PDF (what the till renders from the
    /// local database) goes to CUPS as it is on Unix, which prints PDF itself.
    /// </summary>
    public class ImagePrintDocument : PrintDocument
    {
        private Image imagem;

        public ImagePrintDocument(string impressora)
        {
            if (!string.IsNullOrEmpty(impressora))
                PrinterSettings.PrinterName = impressora;
        }

        public void Print(byte[] imagemBytes)
        {
            if (Environment.OSVersion.Platform == PlatformID.Unix && imagemBytes.Length > 5 && Encoding.ASCII.GetString(imagemBytes, 0, 5) == "%PDF-")
            {
                var inicio = new ProcessStartInfo("lp", "-d \"" + PrinterSettings.PrinterName + "\"") { UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true, CreateNoWindow = true };
                using (var lp = Process.Start(inicio))
                {
                    lp.StandardInput.BaseStream.Write(imagemBytes, 0, imagemBytes.Length);
                    lp.StandardInput.Close();
                    lp.StandardOutput.ReadToEnd();
                    lp.WaitForExit();
                    if (lp.ExitCode != 0)
                        throw new InvalidPrinterException(PrinterSettings);
                }
                return;
            }
            using (var ms = new MemoryStream(imagemBytes))
            using (imagem = Image.FromStream(ms))
            {
                Print();
            }
            imagem = null;
        }

        protected override void OnPrintPage(PrintPageEventArgs e)
        {
            base.OnPrintPage(e);
            if (imagem == null)
                return;

            var area = e.MarginBounds;
            float escala = imagem.Width > area.Width ? (float)area.Width / imagem.Width : 1f;
            e.Graphics.DrawImage(imagem, area.Left, area.Top, imagem.Width * escala, imagem.Height * escala);
            e.HasMorePages = false;
        }
    }
}
