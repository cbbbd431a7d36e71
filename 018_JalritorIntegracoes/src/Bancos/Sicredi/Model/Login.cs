/*
 * Request body with the space-separated scopes that SolicitarTokenAcessoPix serializes and posts.
 */
namespace Jalritor.Integracoes.Bancos.Sicredi.Model
{
    /// <summary>
    /// https://developer.sicredi.com.br/apis/docs/autenticacao#modelo-de-solicitacao--curl
    /// </summary>
    public class Login
    {
        public string scope { get; set; }
    }
}
