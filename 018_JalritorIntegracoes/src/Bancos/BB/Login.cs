/*
 * Gets OAuth access tokens from the bank with the client-credentials flow. SolicitarTokenAcesso
 * serves the slip API: it sends the configured Basic value and returns the token or throws.
 * SolicitarTokenAcessoPix builds Basic credentials from the Pix client id and secret, chooses the
 * OAuth host from the Pix base URL, and adds a client certificate. It then stores the token in
 * configuracao.TokenAPIPix and reports failure through its return value instead of throwing.
 */
using Jalritor.Integracoes.Bancos.BB.Model;
using Jalritor.Integracoes.Bancos.Entidades;
using Evvavex.Serialization.Json;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Integracoes.Bancos.Pix;
using System;
using System.Net;

namespace Jalritor.Integracoes.Bancos.BB
{
    public class Login
    {
        public Configuracao configuracao { get; private set; }

        public Login(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        /// <summary>
        /// Solicitar o Token de acesso a API via Basic
        /// </summary>
        public string SolicitarTokenAcesso()
        {
            string strToken = "";
            try
            {
                ParameterHeader header = new ParameterHeader();
                header.Name = "Authorization";
                // TokenBasic is sent as the full Authorization header value, exactly as
                // configured.
                header.Value = configuracao.TokenBasic;
                Comunicacao comunicacaoAPI = new Comunicacao(configuracao.URLAPIOAuth, "/token?grant_type=client_credentials");
                comunicacaoAPI.asParameterHeader(header);

                Jalritor.Integracoes.Bancos.BB.Model.Login login = new Jalritor.Integracoes.Bancos.BB.Model.Login();
                login.scope = "cobrancas.boletos-info cobrancas.boletos-requisicao";
                string body = JsonHelper.SerializeObject(login);
                // The whole process is switched to TLS 1.2 before every token request, whatever
                // the BB constructor did.
                System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                string strRetorno = comunicacaoAPI.asMediaType("application/x-www-form-urlencoded").PostJsonAsync(body);
                Jalritor.Integracoes.Bancos.BB.Model.LoginResponse responseToken = JsonHelper.DeserializeObject<Jalritor.Integracoes.Bancos.BB.Model.LoginResponse>(strRetorno);
                strToken = responseToken.access_token;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
            // Returns access_token as deserialized. Any failure along the way is rethrown with the
            // same message, so callers never receive the empty initial value.
            return strToken;
        }

        /// <summary>
        /// Solicitar o Token de acesso a API via Basic
        /// </summary>
        public string SolicitarTokenAcessoPix()
        {
            // Returns an empty string on success, with the token written into the shared
            // configuracao. On failure it returns the text produced by
            // ErrosHelper.DesserializarErro, so callers must check the result for being non-empty.
            try
            {
                //https://stackoverflow.com/questions/26616197/base-64-encoding-in-c-sharp
                byte[] tokenBytes = System.Text.Encoding.ASCII.GetBytes(configuracao.ClientIDPix + ":" + configuracao.ClientSecretPix);
                string BBOauthURL;
                // The OAuth host follows the Pix base URL: "api.sandbox" selects the sandbox host,
                // "api.hm" or "api-pix.hm" selects the hm host, and anything else selects
                // production. A null BaseURLPix throws here and ends up in the returned error
                // text.
                if (configuracao.BaseURLPix.Contains("api.sandbox")) //Homologação
                    BBOauthURL = "https://oauth.sandbox.bb.com.br";
                else if (configuracao.BaseURLPix.Contains("api.hm") || configuracao.BaseURLPix.Contains("api-pix.hm")) //Teste
                    BBOauthURL = "https://oauth.hm.bb.com.br";
                else //Produção
                    BBOauthURL = "https://oauth.bb.com.br";
                // The Basic credential is the Base64 of "clientId:clientSecret", encoded as ASCII.
                Comunicacao comunicacaoAPI = new Comunicacao(BBOauthURL, "/oauth/token?grant_type=client_credentials").asAuthenticationHeaderBasic(System.Convert.ToBase64String(tokenBytes));
                // The configured client certificate is attached to this token call only; the slip
                // token call does not send one.
                comunicacaoAPI = comunicacaoAPI.asCertificado(configuracao.Certificado);

                Jalritor.Integracoes.Bancos.BB.Model.Login login = new Jalritor.Integracoes.Bancos.BB.Model.Login();
                login.scope = "cob.read cob.write pix.read pix.write webhook.read webhook.write";
                string body = JsonHelper.SerializeObject(login);
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                string strRetorno = comunicacaoAPI.asMediaType("application/x-www-form-urlencoded").PostJsonAsync(body);
                Jalritor.Integracoes.Bancos.BB.Model.LoginResponse responseToken = JsonHelper.DeserializeObject<Jalritor.Integracoes.Bancos.BB.Model.LoginResponse>(strRetorno);
                // Success is reported only through this shared field, so later Pix calls made with
                // the same configuracao see the new token.
                configuracao.TokenAPIPix = responseToken.access_token;
            }
            catch (Exception ex)
            {
                // Errors are turned into returned text instead of exceptions, so a failed login
                // does not interrupt the caller.
                return ErrosHelper.DesserializarErro(ex.Message);
            }
            return string.Empty;
        }

    }
}
