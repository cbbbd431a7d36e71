/*
 * Obtains an access token from the authentication service. The constructor checks the required
 * credentials first. SolicitarTokenAcesso then serializes client ID, secret, grant type and
 * audience, posts them to the token path under URLAutenticacao, and stores the returned
 * access_token in the shared configuration, where headers built later pick it up. Failures go to
 * the helper, which translates and throws them.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Model;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using Exception = System.Exception;

namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Metodos
{
    public class Autenticacao
    {
        Configuracao _configuracao { get; set; }
        BaixaCreditosRoyaltiesRalsarexHelper _baixaCreditosRoyaltiesRalsarexHelper { get; set; }

        public Autenticacao(Configuracao configuracao)
        {
            this._configuracao = configuracao;
            this._baixaCreditosRoyaltiesRalsarexHelper = new BaixaCreditosRoyaltiesRalsarexHelper();
            // Validating in the constructor makes a missing credential fail when the object is
            // built, before any request is sent.
            ValidarCampos();
        }

        public void SolicitarTokenAcesso()
        {
            try
            {
                Comunicacao comunicacao = new Comunicacao(_configuracao.URLAutenticacao, "token");
                string json = MontaJsonGetTokenRequest();
                // Writing to the shared configuration is how the new token reaches the operations;
                // the method returns nothing.
                this._configuracao.AccessTokenAtualizado = GetToken(comunicacao, json).access_token;
            }
            catch (Exception e)
            {
                // For recognized error text the helper throws a translated exception; an
                // unauthorized reply makes it request a token again.
                _baixaCreditosRoyaltiesRalsarexHelper.TrataErro(e.Message);
            }
        }

        private string MontaJsonGetTokenRequest()
        {
            try
            {
                GetTokenRequest getTokenRequest = new GetTokenRequest();
                getTokenRequest.client_id = _configuracao.ClientId;
                getTokenRequest.client_secret = _configuracao.ClientSecret;
                getTokenRequest.grant_type = _configuracao.GrantType;
                getTokenRequest.audience = _configuracao.Audience;
                return JsonHelper.SerializeObject(getTokenRequest);
            }
            catch (Exception e)
            {
                // Rewraps with only the message text, which is what the helper parses and the
                // callers match on.
                throw new Exception(e.Message);
            }
        }

        private OAuthResponse GetToken(Comunicacao comunicacao, string json) => JsonHelper.DeserializeObject<OAuthResponse>(comunicacao.PostJsonAsync(json));

        /// <summary>
        /// Checks the fields in order and stops at the first blank one; grant type, audience and
        /// the URLs are not checked.
        /// </summary>
        private void ValidarCampos()
        {
            if (string.IsNullOrWhiteSpace(_configuracao.Usuario))
                throw new RegraDeNegocioException("Usuário obrigatório para comunicação não informado. Verifique!");

            if (string.IsNullOrWhiteSpace(_configuracao.ClientId))
                throw new RegraDeNegocioException("Client ID obrigatório para comunicação não informado. Verifique!");

            if (string.IsNullOrWhiteSpace(_configuracao.ClientSecret))
                throw new RegraDeNegocioException("Client Secret obrigatório para comunicação não informado. Verifique!");
        }
    }
}
