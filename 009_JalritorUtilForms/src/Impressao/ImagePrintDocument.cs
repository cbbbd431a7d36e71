using System.Drawing;
using System.Drawing.Printing;
using System.IO;

namespace Jalritor.Util.Forms.Impressao
{
    /// <summary>
    /// Prints an image (the bytes of a PNG, JPEG or BMP the server rendered) on the named printer,
    /// scaled down to the page's printable width when wider.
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

            Pagina.Preparar(e);
            var area = e.MarginBounds;
            float escala = imagem.Width > area.Width ? (float)area.Width / imagem.Width : 1f;
            e.Graphics.DrawImage(imagem, area.Left, area.Top, imagem.Width * escala, imagem.Height * escala);
            e.HasMorePages = false;
        }
    }
}
