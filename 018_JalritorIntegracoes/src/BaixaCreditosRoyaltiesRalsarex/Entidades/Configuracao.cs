/*
 * Settings shared by every operation: token request credentials, the authentication and
 * consumption base URLs, and the initial and refreshed tokens.
 */
namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades
{
    public class Configuracao
    {
        public string Usuario { get; set; }
        public string ClientId { get; set; }
        public string ClientSecret { get; set; }
        public string GrantType { get; set; }
        public string Audience { get; set; }
        public string AccessToken { get; set; }
        /// <summary>
        /// Each token request writes this value, and new headers use it in place of AccessToken
        /// whenever it is non-null.
        /// </summary>
        public string AccessTokenAtualizado { get; set; }
        public string URLAutenticacao { get; set; }
        public string URLConsumo { get; set; }
    }
}
