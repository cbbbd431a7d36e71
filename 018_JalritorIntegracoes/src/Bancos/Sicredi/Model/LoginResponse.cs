namespace Jalritor.Integracoes.Bancos.Sicredi.Model
{
    internal class LoginResponse
    {
        public string access_token { get; set; }
        public string token_type { get; set; }
        /// <summary>
        /// Tempo de expiração do token OAuth
        /// segundos
        /// </summary>
        public int expires_in { get; set; }
    }
}
