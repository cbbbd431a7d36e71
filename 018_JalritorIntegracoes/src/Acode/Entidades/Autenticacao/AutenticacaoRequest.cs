/*
 * Login and password that Autenticar serializes to JSON as the request body.
 */
namespace Jalritor.Integracoes.Acode.Entidades.Autenticacao
{
    public class AutenticacaoRequest
    {
        public string Login { get; set; }
        public string Senha { get; set; }
    }
}
