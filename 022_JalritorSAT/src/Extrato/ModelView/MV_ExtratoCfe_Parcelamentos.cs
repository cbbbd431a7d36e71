/*
 * Describes one installment row: due date and value for a customer, together with the emitter
 * details and document number repeated on every row. Each row is therefore self-contained for
 * printing.
 */
namespace Jalritor.SAT.Extrato.ModelView
{
    public class MV_ExtratoCfe_Parcelamentos
    {
        public string ChaveAcesso { get; set; }

        public string NumeroCfe { get; set; }

        public string Cliente { get; set; }

        /// <summary>
        /// The due date and value are strings, already formatted before they are stored.
        /// </summary>
        public string Vencimento { get; set; }

        public string Valor { get; set; }

        public string RazaoSocialEmi { get; set; }

        public string CnpjEmi { get; set; }

        public string IeEmi { get; set; }

        public string EnderecoCompEmi { get; set; }

        public string TelefoneEmi { get; set; }

        public string DataHoraEmissao { get; set; }

        public string SerieCfe { get; set; }
    }
}
