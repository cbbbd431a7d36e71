/*
 * JSON body of a cancellation: the debit ID and its creation date as text.
 */
namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Model
{
    public class CancelationRequest
    {
        public string consumptionId { get; set; }
        public string creation_date { get; set; }
    }
}
