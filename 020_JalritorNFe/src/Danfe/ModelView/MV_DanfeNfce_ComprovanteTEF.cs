/*
 * Wraps one block of text in TextoComprovante, null until assigned.
 */
namespace Jalritor.NF_e.Danfe.ModelView
{
    public class MV_DanfeNfce_ComprovanteTEF
    {
        public string TextoComprovante { get; set; }

    }
}
