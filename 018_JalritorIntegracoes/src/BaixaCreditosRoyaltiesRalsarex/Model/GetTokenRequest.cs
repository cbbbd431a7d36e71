/*
 * JSON body of the token request, filled from the configuration.
 */
namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Model
{
    public class GetTokenRequest
    {
        public string client_id { get; set; }
        public string client_secret { get; set; }
        public string grant_type { get; set; }
        public string audience { get; set; }
    }
}
