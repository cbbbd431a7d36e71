/*
 * Wrapper for the single error a failed cancellation reports.
 */
namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Model
{
    public class CancelationResult
    {
        public Errors error { get; set; }
    }
}
