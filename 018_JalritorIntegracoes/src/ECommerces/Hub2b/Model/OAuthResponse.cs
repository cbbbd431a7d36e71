/*
 * Token reply with access and refresh tokens and a token type; expires_in is kept as a string, not
 * a number.
 */
using Newtonsoft.Json.Converters;
using Newtonsoft.Json;

namespace Jalritor.Integracoes.ECommerces.Hub2b.Model
{
    class OAuthResponse
    {
        public string refresh_token { get; set; }
        public string token_type { get; set; }
        public string access_token { get; set; }
        public string expires_in { get; set; }
    }
}
