/*
 * One title/value pair for a pickup-password section of the receipt.
 */
namespace Jalritor.SAT.Extrato.ModelView
{
    public class MV_ExtratoCfe_ComprovanteSenhaRetirada
    {
        public string Titulo { get; set; }

        public string Valor { get; set; }
    }
}
