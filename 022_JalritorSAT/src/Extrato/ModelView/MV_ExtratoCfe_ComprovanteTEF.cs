/*
 * A single block of TEF receipt text kept as one string.
 */
namespace Jalritor.SAT.Extrato.ModelView
{
    public class MV_ExtratoCfe_ComprovanteTEF
    {
        public string TextoComprovante { get; set; }
    }
}
