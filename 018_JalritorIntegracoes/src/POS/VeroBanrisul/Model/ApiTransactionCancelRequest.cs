/*
 * Body that CancelarTransacao serializes to cancel one transaction.
 */
namespace Jalritor.Integracoes.POS.VeroBanrisul.Model
{
    public class ApiTransactionCancelRequest
    {
        public string pdvToken { get; set; }
        public string transactionToken { get; set; }
    }
}
