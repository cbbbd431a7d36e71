/*
 * Reply to a cancellation: status text, an optional error wrapper and a message.
 */
namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Model
{
    public class CancelationResponse
    {
        public string status { get; set; }
        public CancelationResult result { get; set; }
        public string message { get; set; }
    }
}
