namespace Jalritor.Integracoes.Bancos.Bradesco.Model
{
    /// <summary>
    /// Claims of the JWT signed to ask Bradesco for a token: audience (the token address),
    /// subject (the application key), issue and expiry times (Unix seconds), the request id (jti)
    /// and the version.
    /// </summary>
    class PayloadJWT
    {
        public string aud { get; set; }
        public string sub { get; set; }
        public string iat { get; set; }
        public string exp { get; set; }
        public string jti { get; set; }
        public string ver { get; set; }
    }
}
