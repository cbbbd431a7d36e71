/*
 * JSON error body from the card-conciliation API; only instance is used, as the message
 * StoneHelper throws.
 */
namespace Jalritor.Integracoes.ConciliadorasCartoes.Stone.Model
{
    internal class Error
    {
        public string type { get; set; }
        public string title { get; set; }
        public int status { get; set; }
        public string detail { get; set; }
        public string instance { get; set; }
        public string traceId { get; set; }
    }
}
