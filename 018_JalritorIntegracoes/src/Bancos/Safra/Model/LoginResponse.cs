/*
 * Data holder for the token response that Safra's login call deserializes: access token, refresh
 * token and lifetime in seconds.
 */
namespace Jalritor.Integracoes.Bancos.Safra.Model
{
    public sealed class LoginResponse
    {
        public string access_token { get; set; }
        public string token_type { get; set; }
        public int expires_in { get; set; }
        public string refresh_token { get; set; }        
    }
}
