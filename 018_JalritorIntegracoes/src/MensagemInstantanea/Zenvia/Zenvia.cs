/*
 * Entry point for sending an SMS through Zenvia with a stored configuration. Each call builds a
 * new EnviarSMS worker for that configuration and returns its string result. Any exception is
 * rethrown as RegraDeNegocioException carrying only the original message.
 */
using System;

namespace Jalritor.Integracoes.MensagemInstantanea.Zenvia
{
    using Jalritor.Integracoes.MensagemInstantanea.Entidades;
    using Jalritor.Integracoes.Mensagens.Entidades;
    using Jalritor.Util.UI.Mensagens.Exception;

    public class Zenvia
    {
        #region Objetos e Variáveis
        private Configuracao _configuracao;
        #endregion

        #region Construtor
        public Zenvia(Configuracao configuracao)
        {
            _configuracao = configuracao;
        }
        #endregion

        #region Métodos Públicos
        public string EnviarSMS(ParametrosEnvioMensagem Mensagem)
        {
            try
            {
                return new EnviarSMS(_configuracao).Enviar(Mensagem);
            }
            catch (Exception Ex)
            {
                throw new RegraDeNegocioException(Ex.Message);
            }
        }
        #endregion
    }
}
