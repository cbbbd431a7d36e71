/*
 * Login reply read by Autenticar; Expiracao stays a string and is not parsed into a date.
 */
namespace Jalritor.Integracoes.Acode.Entidades.Autenticacao
{
    public class AutenticacaoResponse
    {
        public string ApiKey { get; set; }
        public string Expiracao { get; set; }
        public string Mensagem { get; set; }
    }
}
