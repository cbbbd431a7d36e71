using System;
using System.Drawing;

namespace Jalritor.Util.Forms.Impressao
{
    /// <summary>
    /// The page a print document draws on.
    /// </summary>
    public static class Pagina
    {
        /// <summary>
        /// Writes a line of text at a point of the page. Mono's printer graphics (CUPS) places and
        /// sizes text in points while the page's bounds, its measured text and its images are in
        /// hundredths of an inch: there the text is scaled to them.
        /// </summary>
        public static void Escrever(Graphics graphics, string texto, Font fonte, float x, float y)
        {
            var estado = graphics.Save();
            if (Type.GetType("Mono.Runtime") != null)
                graphics.ScaleTransform(0.72f, 0.72f);
            graphics.DrawString(texto, fonte, Brushes.Black, x, y);
            graphics.Restore(estado);
        }
    }
}
