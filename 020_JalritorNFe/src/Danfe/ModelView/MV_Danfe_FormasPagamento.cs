/*
 * Holds one payment entry: integer Linha and Coluna, both 0 until set, plus three text fields.
 */
namespace Jalritor.NF_e.Danfe.ModelView
{
    public class MV_Danfe_FormasPagamento
    {
        public int Linha { get; set; }
        public int Coluna { get; set; }

        public string FormaPagamento { get; set; }

        public string Data { get; set; }

        public string Valor { get; set; }
    }
}
