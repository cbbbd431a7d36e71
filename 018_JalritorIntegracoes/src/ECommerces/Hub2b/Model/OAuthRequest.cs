/*
 * Fields of an OAuth token request, covering client credentials, password and refresh-token
 * grants; grant_type selects which others apply.
 */
namespace Jalritor.Integracoes.ECommerces.Hub2b.Model
{
    class OAuthRequest
    {
        public string client_id { get; set; }
        public string client_secret { get; set; }
        public string grant_type { get; set; }
        public string refresh_token { get; set; }
        public string scope { get; set; }
        public string username { get; set; }
        public string password { get; set; }
    }
}
