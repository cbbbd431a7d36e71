/*
 * Obtains an OAuth access token from the Itaú token endpoint with the client-credentials grant.
 * The application key and TokenBasic go in a form-encoded body, with the client certificate
 * attached. The token and its lifetime come back as an Autenticacao, whose ChaveTransacao is the
 * bearer value that the boleto and certificate calls read from configuracao.Autenticacao.
 */
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Integracoes.Bancos.Itau.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Evvavex.Serialization.Json;
using System;
using System.Collections.Generic;
using System.Net;

namespace Jalritor.Integracoes.Bancos.Itau
{
    class Login
    {
        public Configuracao configuracao { get; private set; }

        public Login(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        public Autenticacao GerarChaveTransacao()
        {
            try
            {
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                Autenticacao retorno;
                string route = "/token";
                string request = "client_id="
                    + configuracao.DeveloperApplicationKey + "&client_secret="
                    + configuracao.TokenBasic + "&grant_type=client_credentials";

                Comunicacao comunicacao = new Comunicacao(configuracao.URLAPIOAuth, route, "");
                comunicacao.asCertificado(configuracao.Certificado);
                comunicacao.asParameterHeader(new List<ParameterHeader>() { new ParameterHeader { Name = "User-Agent", Value = "Evvavex.ERP360" } });
                string response = comunicacao.asMediaType("application/x-www-form-urlencoded").PostJsonAsync(request);
                AuthResponse loginResponse = JsonHelper.DeserializeObject<AuthResponse>(response);

                retorno = new Autenticacao();
                retorno.ChaveTransacao = loginResponse.access_token;
                // Expiry is counted from local time when the response is read. For example, an
                // expires_in of 300 gives the current time plus five minutes.
                retorno.DataExpiracaoChaveTransacao = DateTime.Now.AddSeconds(loginResponse.expires_in);

                return retorno;

            }
            catch (Exception e)
            {
                // Rewrapped with the same message, keeping the original exception as
                // InnerException.
                throw new Exception(e.Message, e);
            }

        }
    }
}
