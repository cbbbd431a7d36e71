/*
 * Entry point for sending an SMS through KingSMS with a stored configuration. Each call builds a
 * new EnviarSMS worker and rethrows any failure as RegraDeNegocioException, passing on only the
 * error text.
 */
using Jalritor.Integracoes.MensagemInstantanea.Entidades;
using Jalritor.Integracoes.MensagemInstantanea.KingSMS.Metodos;
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;

namespace Jalritor.Integracoes.MensagemInstantanea.KingSMS
{
    public class KingSMS
    {
        #region Objetos e Variáveis
        private Configuracao _configuracao;
        #endregion
        public KingSMS(Configuracao configuracao)
        {
            _configuracao = configuracao;
        }
        public string EnviarSMS(ParametrosEnvioMensagem Mensagem)
        {
            try
            {
                // Gives an empty string on success, or an error text when the provider reports a
                // failure status.
                return new EnviarSMS(_configuracao).Enviar(Mensagem);
            }
            catch (Exception Ex)
            {
                throw new RegraDeNegocioException(Ex.Message);
            }
        }
    }
}
