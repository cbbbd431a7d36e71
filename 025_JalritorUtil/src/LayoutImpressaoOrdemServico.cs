/*
 * Print layouts for a service order, numbered from 1, so a default zero matches no layout.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum LayoutImpressaoOrdemServico
    {
        [Description("PDF A4")]
        PDFA4 = 1,

        [Description("PDF Envelope Foto")]
        PDFEnvelopeFoto = 2,

        [Description("Layout 80mm")]
        Layout80mm = 3
    }
}
