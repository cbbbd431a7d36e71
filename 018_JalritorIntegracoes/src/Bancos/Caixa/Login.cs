using System;
using System.Net;
using Newtonsoft.Json.Linq;
using Evvavex.Util;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Util.API;

namespace Jalritor.Integracoes.Bancos.Caixa
{
    /// <summary>
    /// Obtains the bearer token that the Caixa slip worker sends (Autenticacao.ChaveTransacao):
    /// client credentials (DeveloperApplicationKey and TokenBasic, as the other banks' logins use
    /// them) posted to the OpenID Connect token endpoint under URLAPIOAuth.
    /// </summary>
    public class Login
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
                Comunicacao comunicacao = new Comunicacao(configuracao.URLAPIOAuth, "/token", "");
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                string data = "grant_type=client_credentials&client_id=" + configuracao.DeveloperApplicationKey + "&client_secret=" + configuracao.TokenBasic;
                JObject resposta = JObject.Parse(comunicacao.asMediaType("application/x-www-form-urlencoded").PostJsonAsync(data));

                Autenticacao autenticacao = new Autenticacao();
                autenticacao.ChaveTransacao = ConversorHelper.String(resposta["access_token"]);
                autenticacao.DataExpiracaoChaveTransacao = DateTime.Now.AddSeconds(ConversorHelper.Int(resposta["expires_in"]));
                autenticacao.AtualizacaoChaveTransacao = ConversorHelper.String(resposta["refresh_token"]);
                return autenticacao;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
        }
    }
}
