/*
 * Tokens for the order API request headers: AccessToken is required, while CPFToken and OAuthToken
 * are sent only when present.
 */
namespace Jalritor.Integracoes.Giver.Entidades
{
    public class Configuracao
    {
        public string AccessToken { get; set; }
        public string CPFToken { get; set; }
        public string OAuthToken { get; set; }
    }
}
