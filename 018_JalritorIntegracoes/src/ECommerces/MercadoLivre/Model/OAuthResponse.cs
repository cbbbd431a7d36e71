namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Model
{
    /// <summary>
    /// Only the fields copied into the configuration are mapped; any other keys in the token
    /// response are ignored.
    /// </summary>
    internal class OAuthResponse
    {
        public string access_token { get; set; }
        public string user_id { get; set; }
        public string refresh_token { get; set; }
    }

    /// <summary>
    /// Body of the token request: an authorization code exchange (code and redirect address) or
    /// a renewal (refresh_token), with the application's id and secret. Unset fields are left
    /// out when it is written.
    /// </summary>
    internal class OAuthRequest
    {
        public string grant_type { get; set; }
        public string client_id { get; set; }
        public string client_secret { get; set; }
        public string code { get; set; }
        public string redirect_uri { get; set; }
        public string refresh_token { get; set; }
    }
}
