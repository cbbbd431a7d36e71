/*
 * Body of a Vero/Banrisul transaction-creation request: amount, payment method, optional
 * installment count, print and wait flags, and free comments.
 */
namespace Jalritor.Integracoes.POS.VeroBanrisul.Model
{
    public class ApiTransactionCreateRequest
    {
        public ApiTransactionCreateRequest()
        {
            // Installments stays null unless a caller sets it, which leaves the count absent for
            // payments without installments.
            this.installments = null;
        }

        public string pdvToken { get; set; }
        public string pdvVersion { get; set; }
        public string merchantDocumentNumber { get; set; }
        public int amount { get; set; }
        public string method { get; set; }
        public int? installments { get; set; }
        public bool print { get; set; }
        public bool waitUser { get; set; }
        public string comments { get; set; }

    }
}
