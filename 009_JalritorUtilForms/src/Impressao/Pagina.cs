using System;
using System.Drawing.Printing;

namespace Jalritor.Util.Forms.Impressao
{
    /// <summary>
    /// The page a print document draws on.
    /// </summary>
    internal static class Pagina
    {
        /// <summary>
        /// Mono's printer graphics (CUPS) draws in points while the page's bounds and the measured
        /// text are in hundredths of an inch: the page is scaled to them.
        /// </summary>
        internal static void Preparar(PrintPageEventArgs e)
        {
            if (Type.GetType("Mono.Runtime") != null)
                e.Graphics.ScaleTransform(0.72f, 0.72f);
        }
    }
}
