/*
 * Gets a Unicred access token. Login and Senha from configuracao are serialized as JSON and posted
 * to /oauth2/v2/grant-token on URLAPIOAuth, with an apiKey header taken from TokenBasic. The
 * reply's accessToken and expiry are returned as an Autenticacao.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Integracoes.Bancos.Unicred.Model;
using Jalritor.Util.API;
using System;
using System.Net;
using TextoHelper = Evvavex.Util.TextoHelper;

namespace Jalritor.Integracoes.Bancos.Unicred
{
    public class Login
    {
        public Entidades.Configuracao configuracao { get; private set; }

        public Login(Entidades.Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        public Autenticacao GerarChaveTransacao()
        {
            try
            {
                Autenticacao obj = new Autenticacao();

                var auth = new Auth();
                auth.nomeUsuario = this.configuracao.Login;
                auth.senha = this.configuracao.Senha;
                var strAuth = JsonHelper.SerializeObject(auth);

                var parameterHeader = new Util.API.Entidades.ParameterHeader();

                parameterHeader.Name = "apiKey";
                parameterHeader.Value = this.configuracao.TokenBasic;

                var comunicacao = new Comunicacao(this.configuracao.URLAPIOAuth, $"/oauth2/v2/grant-token", "");
                comunicacao.asParameterHeader(parameterHeader);

                // ServicePointManager.SecurityProtocol is process-wide, so this sets TLS 1.2 for
                // every later request in the process, not only this one.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                var response = comunicacao.asMediaType("application/x-www-form-urlencoded").PostJsonAsync(strAuth);

                var authResponse = JsonHelper.DeserializeObject<AuthResponse>(response);

                obj = new Autenticacao();
                obj.ChaveTransacao = authResponse.accessToken;
                // Expiry is the local clock plus tokenExpirationTime read as seconds; "3600", for
                // example, gives one hour from now.
                obj.DataExpiracaoChaveTransacao = DateTime.Now.AddSeconds(ConversorHelper.Int(authResponse.tokenExpirationTime));

                return obj;
            }
            catch (Exception erro)
            {
                throw new Exception(erro.Message, erro);
            }
        }
    }
}
