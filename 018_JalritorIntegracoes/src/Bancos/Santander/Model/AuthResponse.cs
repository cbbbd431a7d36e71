/*
 * Holds the token and its lifetime in seconds from Santander's OAuth reply.
 */
namespace Jalritor.Integracoes.Bancos.Santander.Model
{
    class AuthResponse
    {
        public string access_token { get; set; }
        public int expires_in { get; set; }
    }
}
