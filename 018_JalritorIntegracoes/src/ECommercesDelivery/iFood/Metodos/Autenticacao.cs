/*
 * Obtains an iFood access token with the OAuth password grant. It posts a form-encoded body to
 * urlComunicacao + "/oauth/token" containing the client id, client secret, username and password
 * from the configuration. It then stores the returned access_token in the configuration's
 * TokenAcessoiFood. The result is delivered only as that side effect on the object passed in; Auth
 * returns nothing.
 */
using System;
using System.IO;
using System.Net;
using Jalritor.Util;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Jalritor.Integracoes.ECommercesDelivery.iFood.Model;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.Integracoes.ECommercesDelivery.iFood.Metodos
{
    class Autenticacao
    {
        private String urlComunicacao;

        public Autenticacao(String urlComunicacao)
        {
            this.urlComunicacao = urlComunicacao;
        }

        public void Auth(ECommerceDeliveryConfiguracao eCommerceConfiguracao)
        {
            String retornoRespota = string.Empty;
            Auth response;
            // Every value is URL-encoded, so characters such as & or = in the secret or password
            // cannot split the form fields; grant_type is fixed to password.
            String postData = "client_id=" + WebUtility.UrlEncode(eCommerceConfiguracao.ClientIDiFood.ToString()) + 
                              "&client_secret=" + WebUtility.UrlEncode(eCommerceConfiguracao.ClientSecretiFood) + 
                              "&grant_type=password&username="    + WebUtility.UrlEncode(eCommerceConfiguracao.UsernameiFood) + 
                              "&password=" + WebUtility.UrlEncode(eCommerceConfiguracao.PasswordiFood);
            try
            {
                HttpWebRequest request = WebRequest.Create(urlComunicacao + "/oauth/token") as HttpWebRequest;
                request.Method = "POST";
                request.ContentType = "application/x-www-form-urlencoded";

                // The request body must be written and closed before GetResponse is called,
                // because the request is sent at that point.
                StreamWriter myWriter = new StreamWriter(request.GetRequestStream());
                myWriter.Write(postData);
                myWriter.Close();

                StreamReader sr = new StreamReader(request.GetResponse().GetResponseStream());
                retornoRespota = sr.ReadToEnd();
                sr.Close();

                request.GetResponse().Close();

                response = SerializacaoHelper.JsonDeserialize<Auth>(retornoRespota);

                // The assignment is the last step, so any exception thrown earlier leaves the
                // previous TokenAcessoiFood unchanged.
                eCommerceConfiguracao.TokenAcessoiFood = response.access_token;
            }
            catch (WebException ex)
            {
                // Only the WebException message is used here; the response body is not read.
                iFoodHelper.TrataErro(ex.Message, "");
            }
            catch (RegraDeNegocioException ex)
            {
                iFoodHelper.TrataErro(ex);
            }
        }
    }
}
