/*
 * Gets OAuth tokens from the "/oauth/token" path of the authentication URL and stores them in the
 * shared configuration. GeraTokenAcesso uses the password grant and saves both access and refresh
 * tokens. AtualizaTokenAcesso uses the refresh_token grant with up to two attempts and saves only
 * the new access token. Refresh failures go to DeliveryMuchHelper with the configuration attached.
 * For an "Unknown or invalid refresh token" reply, the helper runs a fresh password login that
 * rewrites both tokens before the next attempt.
 */
using Evvavex.Serialization.Json;
using Jalritor.Util.API;
using Jalritor.Util.API.Exceptions;
using Jalritor.Util.UI.Mensagens.Exception;
using System.IO;
using System.Net;
using Jalritor.Integracoes.ECommercesDelivery.DeliveryMuch.Model;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Jalritor.Integracoes.ECommercesDelivery.Excecao;

namespace Jalritor.Integracoes.ECommercesDelivery.DeliveryMuch.Metodos
{
    internal class Autenticacao
    {
        private ECommerceDeliveryConfiguracao _eCommerceConfiguracao;

        public Autenticacao(ECommerceDeliveryConfiguracao eCommerceConfiguracao)
        {
            _eCommerceConfiguracao = eCommerceConfiguracao;
            // Sets TLS 1.2 process-wide, as Administracao does, since either class may make the
            // first request.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
        }

        public void GeraTokenAcesso()
        {
            try
            {
                AuthRequest body = new AuthRequest();
                AuthResponse response = new AuthResponse();
                body.grant_type = "password";
                body.client_id = _eCommerceConfiguracao.ClientIDDeliveryMuch;
                body.client_secret = _eCommerceConfiguracao.ClientSecretDeliveryMuch;
                body.username = _eCommerceConfiguracao.UsernameDeliveryMuch;
                body.password = _eCommerceConfiguracao.PasswordDeliveryMuch;
                // In OpenID Connect, the offline_access scope asks the server to issue a refresh
                // token alongside the access token.
                body.scope = "offline_access";
                string requestJson = JsonHelper.SerializeObject(body);
                string responseJson = new Comunicacao(_eCommerceConfiguracao.WebServiceAutenticacao, "/oauth/token", "").PostJsonAsync(requestJson);
                response = JsonHelper.DeserializeObject<AuthResponse>(responseJson);
                _eCommerceConfiguracao.AccessTokenDeliveryMuch = response.access_token;
                // Both tokens are overwritten together, so a later refresh uses the pair from this
                // login.
                _eCommerceConfiguracao.RefreshTokenDeliveryMuch = response.refresh_token;
            }
            catch (WebException ex)
            {
                string exception = ex.Message;
                if (ex.Response != null)
                {
                    using (StreamReader resped = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        exception = resped.ReadToEnd();
                    }
                }
                // Without an attached configuration, the helper cannot re-login, so a
                // refresh-token error here is only translated, never retried.
                new DeliveryMuchHelper().TrataErro(exception);
            }
            catch(RequestException ex)
            {
               new DeliveryMuchHelper().TrataErro(ex.Message);
            }
            catch (RegraDeNegocioException ex)
            {
                new DeliveryMuchHelper().TrataErro(ex.Message);
            }
            catch (TokenException ex)
            {
                throw new TokenException(ex.Message, ex);
            }
        }

        public void AtualizaTokenAcesso()
        {
            try
            {
                AuthRequest body = new AuthRequest();
                AuthResponse response = new AuthResponse();
                // Trace: the first attempt fails and the helper returns without throwing, so
                // tentativas is 1 and the loop repeats. A second failure makes tentativas 2 and
                // the loop ends.
                bool sucesso = false;
                int tentativas = 0;
                string responseJson = string.Empty;
                body.client_id = _eCommerceConfiguracao.ClientIDDeliveryMuch;
                body.client_secret = _eCommerceConfiguracao.ClientSecretDeliveryMuch;
                do
                {
                    tentativas++;
                    try
                    {
                        body.grant_type = "refresh_token";
                        // The refresh token is read inside the loop because a helper re-login
                        // between attempts stores a new one in the configuration.
                        body.refresh_token = _eCommerceConfiguracao.RefreshTokenDeliveryMuch;
                        string requestJson = JsonHelper.SerializeObject(body);
                        responseJson = new Comunicacao(_eCommerceConfiguracao.WebServiceAutenticacao, "/oauth/token", "").PostJsonAsync(requestJson);
                        response = JsonHelper.DeserializeObject<AuthResponse>(responseJson);
                        sucesso = true;
                    }
                    catch (WebException ex)
                    {
                        string exception = ex.Message;
                        if (ex.Response != null)
                        {
                            using (StreamReader resped = new StreamReader(ex.Response.GetResponseStream()))
                            {
                                exception = resped.ReadToEnd();
                            }
                        }
                        // asRefreshToken gives the helper the configuration it needs to call
                        // GeraTokenAcesso on an invalid refresh token.
                        new DeliveryMuchHelper().asRefreshToken(_eCommerceConfiguracao).TrataErro(exception);
                    }
                    catch (RequestException ex)
                    {
                        new DeliveryMuchHelper().asRefreshToken(_eCommerceConfiguracao).TrataErro(ex.Message);
                    }
                    catch (RegraDeNegocioException ex)
                    {
                        new DeliveryMuchHelper().asRefreshToken(_eCommerceConfiguracao).TrataErro(ex.Message);
                    }
                } while (!sucesso && tentativas <= 1);
                // If neither attempt succeeded and the helper threw nothing, response is still the
                // object created before the loop. Its access_token is then what gets stored. The
                // refresh token is never updated from a refresh reply.
                _eCommerceConfiguracao.AccessTokenDeliveryMuch = response.access_token;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
            catch (TokenException ex)
            {
                throw new TokenException(ex.Message, ex);
            }
        }
    }
}
