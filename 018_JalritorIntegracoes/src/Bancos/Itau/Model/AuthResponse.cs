/*
 * Token response body. Login reads access_token and expires_in, a count of seconds.
 */
namespace Jalritor.Integracoes.Bancos.Itau.Model
{
    class AuthResponse
    {
        public string access_token { get; set; }
        public string token_type { get; set; }
        public string scope { get; set; }
        public int expires_in { get; set; }
    }
}
