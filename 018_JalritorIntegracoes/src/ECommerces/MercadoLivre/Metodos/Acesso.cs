/*
 * Obtains and renews the marketplace OAuth tokens for the account held in a shared
 * ECommerceConfiguracao. Gerar exchanges the stored authorization code and Atualizar exchanges the
 * stored refresh token. Both build an OAuthRequest body, post it to oauth/token on the configured
 * web service, and write the returned access and refresh tokens back onto the same configuration
 * object, where callers read them. Failures go to MercadoLivreHelper.TratarErro. In Atualizar, a
 * TokenException thrown by that handler leads to a redirect to the authorization page.
 */
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Util.API;
using System;
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommerces.MercadoLivre.Model;
using Jalritor.Integracoes.ECommerces.Excecao;
using System.Net;

namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Metodos
{
    internal class Acesso
    {
        /// <summary>
        /// Read for the credentials and overwritten with the new tokens, so every holder of this
        /// instance sees the update.
        /// </summary>
        private ECommerceConfiguracao _eCommerceConfiguracao;

        public Acesso(ECommerceConfiguracao eCommerceConfiguracao)
        {
            _eCommerceConfiguracao = eCommerceConfiguracao;
        }

        public void Gerar()
        {
            try
            {
                string json = MontaJsonGerarToken();

                OAuthResponse oauthResponse = GetOAuthToken(json);

                // Both tokens are replaced together, and MontaJsonAtualizarToken reads the refresh
                // token stored here, so the next Atualizar renews with this value.
                _eCommerceConfiguracao.AccessTokenMercadoLivre = oauthResponse.access_token;
                _eCommerceConfiguracao.RefreshTokenMercadoLivre = oauthResponse.refresh_token;
            }
            catch (WebException ex)
            {
                // WebException uses the overload that takes the whole exception; other errors pass
                // only their message.
                MercadoLivreHelper.TratarErro(ex, false);
            }
            catch (Exception ex)
            {
                MercadoLivreHelper.TratarErro(ex.Message, false);
            }
        }

        public void Atualizar()
        {
            try
            {
                string json = MontaJsonAtualizarToken();

                OAuthResponse oauthResponse = GetOAuthToken(json);

                _eCommerceConfiguracao.AccessTokenMercadoLivre = oauthResponse.access_token;
                _eCommerceConfiguracao.RefreshTokenMercadoLivre = oauthResponse.refresh_token;
            }
            catch (WebException ex)
            {
                MercadoLivreHelper.TratarErro(ex, false);
            }
            catch (Exception ex)
            {
                // Only a TokenException thrown by TratarErro is caught here and answered with the
                // redirect; any other exception from TratarErro propagates to the caller.
                try
                {
                    MercadoLivreHelper.TratarErro(ex.Message, false);
                }
                catch (TokenException)
                {
                    try
                    {
                        // Depends on HttpContext.Current, so it only works during an ASP.NET
                        // request; outside one, Current is null and the resulting exception goes
                        // to the catch below.
                        System.Web.HttpContext.Current.Response.Redirect("https://auth.mercadolivre.com.br/authorization?response_type=code&client_id=" +
                                                                         _eCommerceConfiguracao.AppIDMercadoLivre + "&redirect_uri=" +
                                                                         _eCommerceConfiguracao.UrlRedirecionamentoMercadoLivre);
                    }
                    catch (WebException wex)
                    {
                        MercadoLivreHelper.TratarErro(wex, false);
                    }
                    catch (Exception exa)
                    {
                        MercadoLivreHelper.TratarErro(exa.Message, false);
                    }
                }
            }
        }

        /// <summary>
        /// Sets code and redirect_uri and leaves refresh_token null; nulls are ignored when
        /// serializing, so the unused field is left out of the body.
        /// </summary>
        private string MontaJsonGerarToken()
        {
            OAuthRequest oauthRequest = new OAuthRequest();
            oauthRequest.grant_type = "authorization_code";
            oauthRequest.client_id = _eCommerceConfiguracao.AppIDMercadoLivre;
            oauthRequest.client_secret = _eCommerceConfiguracao.ClientSecretMercadoLivre;
            oauthRequest.code = _eCommerceConfiguracao.CodeMercadoLivre;
            oauthRequest.redirect_uri = _eCommerceConfiguracao.UrlRedirecionamentoMercadoLivre;

            return JsonHelper.SerializeObject(oauthRequest, Newtonsoft.Json.NullValueHandling.Ignore);
        }

        /// <summary>
        /// Sets refresh_token and leaves code and redirect_uri null, so those keys are left out of
        /// the JSON.
        /// </summary>
        private string MontaJsonAtualizarToken()
        {
            OAuthRequest oauthRequest = new OAuthRequest();
            oauthRequest.grant_type = "refresh_token";
            oauthRequest.client_id = _eCommerceConfiguracao.AppIDMercadoLivre;
            oauthRequest.client_secret = _eCommerceConfiguracao.ClientSecretMercadoLivre;
            oauthRequest.refresh_token = _eCommerceConfiguracao.RefreshTokenMercadoLivre;

            return JsonHelper.SerializeObject(oauthRequest, Newtonsoft.Json.NullValueHandling.Ignore);
        }

        /// <summary>
        /// Posts without the ParameterHeader that Catalogo attaches, then maps the reply onto
        /// OAuthResponse.
        /// </summary>
        private OAuthResponse GetOAuthToken(string json)
        {
            string result = new Comunicacao(
                _eCommerceConfiguracao.WebService,
                $"oauth/token",
                ""
                ).PostJsonAsync(json);

            return JsonHelper.DeserializeObject<OAuthResponse>(result);
        }
    }
}
