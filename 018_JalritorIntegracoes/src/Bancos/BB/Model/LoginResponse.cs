namespace Jalritor.Integracoes.Bancos.BB.Model
{
    /// <summary>
    /// The bank's OAuth token answer; expires_in is in seconds.
    /// </summary>
    class LoginResponse
    {
        public string access_token { get; set; }
        public string token_type { get; set; }
        public int expires_in { get; set; }
        public string scope { get; set; }
    }
}
