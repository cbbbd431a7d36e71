/*
 * Gets and renews Tray Commerce API tokens, and writes the new access and refresh tokens into the
 * ECommerceConfiguracao object that the caller passes in. Auth posts the consumer key, the secret
 * and the code to /auth/ as a form body with HttpWebRequest. RefreshAuth sends the stored refresh
 * token through Comunicacao.GetAsync. When TrayCommerceHelper.TrataErro raises a TokenException
 * for a failed refresh, RefreshAuth falls back to a full Auth.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.TrayCommerce.Model;
using Jalritor.Util.API;
using System;
using System.IO;
using System.Net;

namespace Jalritor.Integracoes.ECommerces.TrayCommerce.Metodos
{
    internal class Acesso
    {
        private string urlComunicacao;
        public Acesso(string urlComunicacao)
        {
            this.urlComunicacao = urlComunicacao;
            // ServicePointManager is static, so creating any Acesso switches every later
            // HttpWebRequest in the process to TLS 1.2, not only the calls made here.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
        }

        public void Auth(ECommerceConfiguracao eCommerceConfiguracao)
        {
            string result = string.Empty;
            Auth auth;

            string corpo = "consumer_key=" + eCommerceConfiguracao.ConsumerKeyTrayCommerce +
                    "&consumer_secret=" + eCommerceConfiguracao.ConsumerSecretTrayCommerce +
                    "&code=" + eCommerceConfiguracao.Code;

            try
            {
                var httpWebRequest = WebRequest.Create(urlComunicacao + "/auth/") as HttpWebRequest;
                httpWebRequest.Method = "POST";
                httpWebRequest.ContentType = "application/x-www-form-urlencoded";

                StreamWriter streamWriter = new StreamWriter(httpWebRequest.GetRequestStream());
                streamWriter.Write(corpo);
                streamWriter.Close();

                StreamReader streamReader = new StreamReader(httpWebRequest.GetResponse().GetResponseStream());
                result = streamReader.ReadToEnd();
                streamReader.Close();
                httpWebRequest.GetResponse().Close();

                // The JSON reply must carry access_token and refresh_token, and both overwrite the
                // values in the configuration, so the caller sees the new tokens through the same
                // object it passed in.
                auth = JsonHelper.DeserializeObject<Auth>(result);
                eCommerceConfiguracao.AccessTokenTrayCommerce = auth.access_token;
                eCommerceConfiguracao.RefreshTokenTrayCommerce = auth.refresh_token;
            }
            catch (WebException webex)
            {
                // With no response, for example on a timeout, only the exception text is reported;
                // otherwise the server's error body replaces it, so TrataErro sees the API's own
                // message.
                string mensagem = webex.Message;
                if (webex.Response != null)
                    using (var stream = new StreamReader(webex.Response.GetResponseStream()))
                        mensagem = stream.ReadToEnd();

                TrayCommerceHelper.TrataErro(mensagem);
            }
            catch (Exception ex)
            {
                TrayCommerceHelper.TrataErro(ex);
            }
        }

        public void RefreshAuth(ECommerceConfiguracao eCommerceConfiguracao)
        {
            string result = string.Empty;
            try
            {
                // The refresh token goes in the query string, and no access_token dictionary is
                // passed, unlike the order and invoice calls.
                result = new Comunicacao(urlComunicacao, "/auth?refresh_token=" + eCommerceConfiguracao.RefreshTokenTrayCommerce, "").GetAsync();

                Auth auth = JsonHelper.DeserializeObject<Auth>(result);
                eCommerceConfiguracao.AccessTokenTrayCommerce = auth.access_token;
                eCommerceConfiguracao.RefreshTokenTrayCommerce = auth.refresh_token;
            }
            catch (WebException webex)
            {
                string mensagem = webex.Message;
                if (webex.Response != null)
                    using (var stream = new StreamReader(webex.Response.GetResponseStream()))
                        mensagem = stream.ReadToEnd();

                TrayCommerceHelper.TrataErro(mensagem);
            }
            catch (Exception ex)
            {
                try
                {
                    // If TrataErro raises TokenException here, the refresh is dropped and a full
                    // Auth with the consumer credentials is tried; any other exception from
                    // TrataErro propagates.
                    TrayCommerceHelper.TrataErro(ex);
                }
                catch (Excecao.TokenException)
                {
                    try
                    {
                        this.Auth(eCommerceConfiguracao);
                    }
                    catch (WebException webex)
                    {
                        // Auth catches its own failures, so anything reaching these handlers came
                        // out of TrataErro inside Auth and is passed through TrataErro once more.
                        string mensagem = webex.Message;
                        if (webex.Response != null)
                            using (var stream = new StreamReader(webex.Response.GetResponseStream()))
                                mensagem = stream.ReadToEnd();

                        TrayCommerceHelper.TrataErro(mensagem);
                    }
                    catch (Exception ex2)
                    {
                        TrayCommerceHelper.TrataErro(ex2);
                    }
                }
            }
        }
    }
}
