/*
 * Gets a bearer token from the Banrisul /token endpoint with the client-credentials grant and the
 * boletos scope, sending the application key and TokenBasic as Basic credentials. Boleto.Gerar and
 * Consultar call it before their requests.
 */
using System;
using System.Text;
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.API.Exceptions;

namespace Jalritor.Integracoes.Bancos.Banrisul
{
    public class Login
    {
        public Configuracao _configuracao { get; private set; }

        public Login(Configuracao configuracao)
        {
            _configuracao = configuracao;
        }

        public string SolicitarAccessToken()
        {
            string access_token;
            try
            {
                Comunicacao comunicacao = new Comunicacao(_configuracao.URLAPIOAuth, "/token", "");

                // The Basic credentials are Base64 of the ASCII text "key:TokenBasic", e.g. key
                // "abc" and TokenBasic "xyz" give "YWJjOnh5eg=="; characters outside ASCII become
                // "?" before encoding.
                string por = Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes($"{_configuracao.DeveloperApplicationKey}:{_configuracao.TokenBasic}"));

                comunicacao.asAuthenticationHeaderBasic(por);
                comunicacao.asMediaType("application/x-www-form-urlencoded");

                string body = $"grant_type=client_credentials&scope=boletos";

                string result = comunicacao.PostJsonAsync(body);

                Model.LoginResponse loginResponse = JsonHelper.DeserializeObject<Model.LoginResponse>(result);

                access_token = loginResponse.access_token;
            }
            catch (System.Exception Ex)
            {
                throw new System.Exception(Ex.Message, Ex);
            }

            return access_token;
        }
    }
}
