/*
 * Turns an error body into the exception the rest of the integration reacts to: TokenException for
 * expired or bad tokens, RegraDeNegocioException otherwise. For an invalid refresh token, it runs
 * a new password login instead.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommercesDelivery.DeliveryMuch.Model;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;

namespace Jalritor.Integracoes.ECommercesDelivery.DeliveryMuch.Metodos
{
    internal class DeliveryMuchHelper
    {
        /// <summary>
        /// Stays null unless asRefreshToken was called, so the re-login branch needs that call
        /// first.
        /// </summary>
        private ECommerceDeliveryConfiguracao _eCommerceDeliveryConfiguracao;

        public DeliveryMuchHelper asRefreshToken(ECommerceDeliveryConfiguracao eCommerceConfiguracao)
        {
            _eCommerceDeliveryConfiguracao = eCommerceConfiguracao;
            return this;
        }

        public void TrataErro(String exception)
        {
            ErrorResponse errorResponse;
            try
            {
                errorResponse = JsonHelper.DeserializeObject<ErrorResponse>(exception);
            }
            catch
            {
                // Text the deserializer rejects is shown after its brackets and braces are
                // stripped. A body "[oops]" becomes "Erro: oops".
                throw new RegraDeNegocioException(String.Format("Erro: {0}",
                        exception.Replace("[", "").Replace("]", "").Replace("{", "").Replace("}", "").Replace("/t", "").Trim()));
            }

            if (!String.IsNullOrWhiteSpace(errorResponse.error_description))
            {
                if (errorResponse.error_description.Contains("Unauthorized"))
                    throw new RegraDeNegocioException("Acesso negado! Verifique suas configurações e tente novamente!");
                if (errorResponse.error_description.Contains("Unknown or invalid refresh token"))
                {
                    // The new tokens are written into the configuration, and the method carries on
                    // to the errors list without throwing.
                    new Autenticacao(_eCommerceDeliveryConfiguracao).GeraTokenAcesso();
                }
            }
            foreach (Error erro in errorResponse.errors)
            {
                if (erro.message.Contains("jwt expired") || erro.message.Contains("invalid token") || erro.message.Contains("jwt malformed"))
                    throw new Excecao.TokenException("O seu token de acesso expirou!");
                if (erro.message.Contains("Not Authorized"))
                    throw new RegraDeNegocioException("Acesso negado! Verifique suas configurações e tente novamente!");
                // Each remaining message is parsed again as an error body. When that parse fails,
                // it ends as "Erro: " plus the message.
                this.TrataErro(erro.message);
            }
        }
    }
}
