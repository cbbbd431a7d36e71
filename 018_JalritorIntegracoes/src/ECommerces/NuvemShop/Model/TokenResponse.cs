namespace Jalritor.Integracoes.ECommerces.NuvemShop.Model
{
    /// <summary>
    /// Answer of the authorization code exchange: the store's access token and its user (store)
    /// id, as the JSON keys name them.
    /// </summary>
    internal class TokenResponse
    {
        public string access_token { get; set; }
        public long user_id { get; set; }
    }
}
