/*
 * Gets and renews the Hub2b OAuth tokens for one ECommerceConfiguracao, reading the credentials
 * from it and writing the new tokens back into it. Gerar builds a login body from client ID,
 * secret, user and password and posts it to oauth2/login. Atualizar builds a refresh_token body
 * and posts it to oauth2/token. Both deserialize the reply as OAuthResponse and store the access
 * and refresh tokens together. Atualizar needs a refresh token left in the configuration by an
 * earlier Gerar or Atualizar, and any failure goes to Hub2bHelper.TrataErro, which throws.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommerces.Hub2b.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using Newtonsoft.Json;
using System.Net;

namespace Jalritor.Integracoes.ECommerces.Hub2b.Metodos
{
    internal class Acesso
    {
        /// <summary>
        /// Shared with the caller. Pedido and ProdutosVariantes read the tokens written here when
        /// they are constructed, so create them after a successful Gerar or Atualizar if they
        /// should send the new token.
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

                var retorno = PostGenarateToken(json);

                // Both tokens are written only after the post and deserialization succeed. On
                // failure TrataErro throws first and the old tokens stay.
                _eCommerceConfiguracao.AccessTokenHub2b = retorno.access_token;
                _eCommerceConfiguracao.RefreshTokenHub2b = retorno.refresh_token;
            }
            catch (WebException ex)
            {
                Hub2bHelper.TrataErro(ex);
            }
            catch (Exception ex)
            {                
                Hub2bHelper.TrataErro(ex.Message);
            }
        }

        public void Atualizar()
        {
            try
            {
                string json = MontaJsonAtualizarToken();

                var retorno = PostRefreshToken(json);

                _eCommerceConfiguracao.AccessTokenHub2b = retorno.access_token;
                _eCommerceConfiguracao.RefreshTokenHub2b = retorno.refresh_token;
            }
            catch (WebException ex)
            {
                Hub2bHelper.TrataErro(ex);
            }
            catch (Exception ex)
            {                
                Hub2bHelper.TrataErro(ex);
            }
        }

        private string MontaJsonGerarToken()
        {
            OAuthRequest oAuth = new OAuthRequest();
            oAuth.client_id = _eCommerceConfiguracao.ClientIDHub2b;
            oAuth.client_secret = _eCommerceConfiguracao.ClientSecretHub2b;
            oAuth.grant_type = "authorization_code";
            oAuth.scope = "inventory orders catalog";
            oAuth.username = _eCommerceConfiguracao.LoginHub2b;
            oAuth.password = _eCommerceConfiguracao.SenhaHub2b;
                                                                       
            // NullValueHandling.Ignore drops unset fields, so this body carries no refresh_token,
            // and the refresh body carries no username, password or scope.
            return JsonHelper.SerializeObject(oAuth, NullValueHandling.Ignore);
        }

        private string MontaJsonAtualizarToken()
        {
            OAuthRequest oAuth = new OAuthRequest();
            oAuth.client_id = _eCommerceConfiguracao.ClientIDHub2b;
            oAuth.client_secret = _eCommerceConfiguracao.ClientSecretHub2b;
            oAuth.grant_type = "refresh_token";
            oAuth.refresh_token = _eCommerceConfiguracao.RefreshTokenHub2b;            

            return JsonHelper.SerializeObject(oAuth, NullValueHandling.Ignore);
        }

        private OAuthResponse PostRefreshToken(string json)
        {
            Comunicacao comunicacao = new Comunicacao(_eCommerceConfiguracao.WebService, "oauth2/token", "");

            var response = comunicacao.PostJsonAsync(json, null);

            return JsonHelper.DeserializeObject<OAuthResponse>(response);            
        }

        private OAuthResponse PostGenarateToken(string json)
        {
            Comunicacao comunicacao = new Comunicacao(_eCommerceConfiguracao.WebService, "oauth2/login", "");

            var response = comunicacao.PostJsonAsync(json, null);

            return JsonHelper.DeserializeObject<OAuthResponse>(response);            
        }
    }
}
