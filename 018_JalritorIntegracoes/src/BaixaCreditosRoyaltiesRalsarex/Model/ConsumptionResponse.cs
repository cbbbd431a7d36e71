/*
 * Reply to a debit; on SUCCESS, result holds the new debit ID.
 */
namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Model
{
    public class ConsumptionResponse
    {
        public string status { get; set; }
        public string result { get; set; }
        public string message { get; set; }
    }
}
