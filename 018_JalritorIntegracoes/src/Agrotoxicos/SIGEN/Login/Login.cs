/*
 * Opens a SIGEN session from the configured token. GetSessionID calls PostLogin, which posts an
 * empty JSON body to /Acesso/Login with the token in the query string and deserializes the reply
 * into LoginResponse. Errors go to SIGENHelper.TrataErro, tagged with the origem given by the
 * caller.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Agrotoxicos.SIGEN.Entidades;
using Jalritor.Integracoes.Agrotoxicos.SIGEN.Login.Model;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Net;

namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.Login
{
    internal class Login
    {
        private ConfiguracoesSIGEN _configuracoesSIGEN;

        internal Login(ConfiguracoesSIGEN configuracoesSIGEN)
        {
            _configuracoesSIGEN = configuracoesSIGEN;
        }

        internal LoginResponse GetSessionID(Origem origem)
        {
            // This object is created up front, so when a catch runs the method still returns an
            // object, with SessionID and UserAuth left null.
            LoginResponse loginResponse = new LoginResponse();
            try
            {
                loginResponse = PostLogin();
            }
            catch (RegraDeNegocioException ex)
            {
                SIGENHelper.TrataErro(ex.Message, origem, true);
            }
            catch (WebException exw)
            {
                SIGENHelper.TrataErro(exw, origem, true);
            }
            catch (Exception ex)
            {
                SIGENHelper.TrataErro(ex.Message, origem, true);
            }

            return loginResponse;
        }

        private LoginResponse PostLogin()
        {
            string endPoint = $"/Acesso/Login?authToken={_configuracoesSIGEN.Token}";

            string resultado = new Comunicacao(_configuracoesSIGEN.UrlBase, endPoint, "").PostJsonAsync("");

            return JsonHelper.DeserializeObject<LoginResponse>(resultado);
        }
    }
}
