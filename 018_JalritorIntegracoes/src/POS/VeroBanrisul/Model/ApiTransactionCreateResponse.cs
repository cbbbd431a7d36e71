/*
 * Response of transaction creation, holding the token that later status and cancel calls use.
 */
namespace Jalritor.Integracoes.POS.VeroBanrisul.Model
{
    public class ApiTransactionCreateResponse
    {
        public string transaction_token { get; set; }
    }
}
