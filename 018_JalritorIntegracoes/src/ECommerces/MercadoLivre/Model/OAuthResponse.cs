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
}
