/*
 * One payment method and its amount, tied to a receipt by ChaveAcesso.
 */
namespace Jalritor.SAT.Extrato.ModelView
{
    public class MV_ExtratoCfe_FormaPag
    {
        public string ChaveAcesso { get; set; }

        public string Forma { get; set; }

        public string Valor { get; set; }
    }
}
