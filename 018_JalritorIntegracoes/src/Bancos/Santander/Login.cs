/*
 * Gets a Santander client-credentials token. The constructor checks that the boletos URL,
 * application key, TokenBasic and beneficiary code are filled in, and throws otherwise.
 * GerarChaveTransacao posts the key and TokenBasic as client id and secret, using the client
 * certificate, and returns an Autenticacao with the token and its expiry. No refresh token is set.
 */
using Jalritor.Util.API;
using System;
using System.Net;
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Integracoes.Bancos.Safra.Model;
using Jalritor.Integracoes.Bancos.Santander.Model;

namespace Jalritor.Integracoes.Bancos.Santander
{
    class Login
    {
        private Configuracao _configuracao;
        public Login(Configuracao configuracao)
        {
            this._configuracao = configuracao;

            // Validation runs in the constructor, so a Login never exists with any of these four
            // fields missing.
            ValidarConfiguracao();
        }

        private void ValidarConfiguracao()
        {
            if (string.IsNullOrWhiteSpace(this._configuracao.URLAPIBoletos) ||
                string.IsNullOrWhiteSpace(this._configuracao.DeveloperApplicationKey) ||
                string.IsNullOrWhiteSpace(this._configuracao.TokenBasic) ||
                string.IsNullOrWhiteSpace(this._configuracao.CodigoBeneficiario)
                )
                throw new Exception("Dados de acesso Santander não foram informados no cadastro do banco!");
        }

        public Entidades.Autenticacao GerarChaveTransacao()
        {
            Entidades.Autenticacao retorno = null;

            try
            {
                Comunicacao comunicacao = new Comunicacao(this._configuracao.URLAPIBoletos, "/auth/oauth/v2/token", "");
                // TokenBasic is sent as the client secret.
                string data = "client_id=" + this._configuracao.DeveloperApplicationKey + "&client_secret=" + this._configuracao.TokenBasic + "&grant_type=client_credentials";

                // Set before the request, because the setting is process-wide and applies to the
                // connection that follows.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                string retornoAPI = comunicacao.asMediaType("application/x-www-form-urlencoded")                                              
                                               .asCertificado(this._configuracao.Certificado)
                                               .PostJsonAsync(data);
                
                Model.AuthResponse response = JsonHelper.DeserializeObject<Model.AuthResponse>(retornoAPI);

                retorno = new Entidades.Autenticacao();
                retorno.ChaveTransacao = response.access_token;                
                // Expiry is now plus expires_in seconds, e.g. 900 gives fifteen minutes.
                retorno.DataExpiracaoChaveTransacao = DateTime.Now.AddSeconds(response.expires_in);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }

            return retorno;
        }
    }
}
