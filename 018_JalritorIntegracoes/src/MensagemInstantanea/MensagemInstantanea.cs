/*
 * Routes an SMS to a provider implementation chosen by the configured Provedor, and builds a new
 * provider object for each message.
 */
namespace Jalritor.Integracoes.MensagemInstantanea
{
    public class MensagemInstantanea
    {
        private Entidades.Configuracao _configuracao;
        public MensagemInstantanea(Entidades.Configuracao configuracao)
        {
            _configuracao = configuracao;
        }
        public string EnviarSMS(Entidades.Mensagem Mensagem)
        {
            var retorno = string.Empty;
            switch (_configuracao.Provedor)
            {
                case Enumerados.TipoDeProvedor.Zenvia:
                    retorno = new Zenvia.Zenvia(_configuracao).EnviarSMS(Mensagem);
                    break;
                case Enumerados.TipoDeProvedor.KingSMS:
                    retorno = new KingSMS.KingSMS(_configuracao).EnviarSMS(Mensagem);
                    break;
                // A provider that is not listed sends nothing, and the method returns an empty
                // string.
                default:
                    break;
            }

            return retorno;
        }
    }
}
