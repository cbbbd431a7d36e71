/*
 * Token reply; only access_token is read from it.
 */
namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Model
{
    public class OAuthResponse
    {
        public string access_token { get; set; }
    }
}
