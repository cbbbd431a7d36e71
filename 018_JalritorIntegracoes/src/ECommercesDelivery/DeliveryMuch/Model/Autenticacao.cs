using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.DeliveryMuch.Model
{
    /// <summary>
    /// Body of a token request: by password (username, password, scope) or by refresh token.
    /// </summary>
    internal class AuthRequest
    {
        public string grant_type { get; set; }
        public string client_id { get; set; }
        public string client_secret { get; set; }
        public string username { get; set; }
        public string password { get; set; }
        public string scope { get; set; }
        public string refresh_token { get; set; }
    }

    /// <summary>
    /// The platform's token answer.
    /// </summary>
    internal class AuthResponse
    {
        public string access_token { get; set; }
        public string refresh_token { get; set; }
        public string token_type { get; set; }
        public int expires_in { get; set; }
    }

    /// <summary>
    /// One page of orders (docs).
    /// </summary>
    internal class PedidoResponse
    {
        public List<Doc> docs { get; set; } = new List<Doc>();
    }
}
