/*
 * Obtains access credentials for three bank APIs. The e-commerce key comes from posting TokenBasic
 * as a token header, with the expiry taken from the server. The collection token uses an OAuth
 * password grant with the headers ParametrosHeaderAPICobranca builds, and its expiry is computed
 * locally. The Pix token uses client credentials with Basic auth and a certificate, and is stored
 * in configuracao.TokenAPIPix instead of being returned. Each posting method forces TLS 1.2
 * process-wide first.
 */
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Integracoes.Bancos.Sicredi.APIEcomm.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.API.Exceptions;
using System;
using System.Collections.Generic;
using System.Net;
using System.Text;
using Evvavex.Serialization.Json;
using APICobranca_ErrosHelper = Jalritor.Integracoes.Bancos.Sicredi.APICobranca.ErrosHelper;
using Pix_ErrosHelper = Jalritor.Integracoes.Bancos.Pix.ErrosHelper;

namespace Jalritor.Integracoes.Bancos.Sicredi
{
    internal class Login
    {
        public Configuracao configuracao { get; private set; }

        public Login(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        /// <summary>
        /// The returned Autenticacao is not stored here; APIEcomm.Boleto can use it only once it
        /// sits in configuracao.Autenticacao.
        /// </summary>
        public Autenticacao GerarChaveTransacaoEcomm()
        {
            try
            {
                var headers = new List<ParameterHeader>();

                /* Required */
                var tokenBasic = new ParameterHeader();
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                tokenBasic.Name = "token";
                tokenBasic.Value = configuracao.TokenBasic;
                headers.Add(tokenBasic);

                Comunicacao comunicacao = new Comunicacao(configuracao.URLAPIBoletos, "/v1/boleto/autenticacao");
                comunicacao.asParameterHeader(headers);
                // No body is sent; the credential travels only in the header.
                var result = comunicacao.PostJsonAsync("");

                var resultado = JsonHelper.DeserializeObject<AutenticacaoResponse>(result);
                Autenticacao autenticacao = new Autenticacao();
                autenticacao.ChaveTransacao = resultado.chaveTransacao;
                autenticacao.DataExpiracaoChaveTransacao = resultado.dataExpiracao;
                return autenticacao;
            }
            catch (RequestException ex)
            {
                var erro = ex.Message;

                // Reduced to code and message; if parsing the error JSON throws, that exception
                // escapes unwrapped.
                var erroJson = JsonHelper.DeserializeObject<Erro>(erro);
                string mensagemErro = "";
                mensagemErro += "Codigo: " + erroJson.codigo + " Mensagem: " + erroJson.mensagem;
                throw new Exception(mensagemErro, ex);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
        }

        public Autenticacao GerarChaveTransacaoAPICobranca()
        {
            try
            {
                string postData = string.Empty;
                // Form-encoded body; the login and password are URL-escaped before insertion.
                postData = "grant_type=password&username=" + WebUtility.UrlEncode(configuracao.Login) + "&password=" + WebUtility.UrlEncode(configuracao.Senha) + "&scope=cobranca";

                // Uses URLAPIOAuth rather than URLAPIBoletos, and the body goes out with the form
                // media type through PostJsonAsync.
                Comunicacao comunicacao = new Comunicacao(configuracao.URLAPIOAuth, "/token")
                    .asMediaType("application/x-www-form-urlencoded");
                comunicacao.asParameterHeader(ParametrosHeaderAPICobranca());

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                var result = comunicacao.PostJsonAsync(postData);

                var resultado = JsonHelper.DeserializeObject<APICobranca.Model.AutenticacaoResponse>(result);
                Autenticacao autenticacao = new Autenticacao();
                autenticacao.ChaveTransacao = resultado.access_token;
                // Expiry comes from the local clock: expires_in 3600 at 10:00 gives 11:00. Network
                // delay makes the stored expiry slightly later than the server's.
                autenticacao.DataExpiracaoChaveTransacao = DateTime.Now.AddSeconds(resultado.expires_in);
                return autenticacao;
            }
            catch (RequestException ex)
            {
                // Both branches pass the message through the collection
                // ErrosHelper.AjustaMensagemErro and keep the original as inner exception.
                throw new Exception(APICobranca_ErrosHelper.AjustaMensagemErro(ex.Message), ex);
            }
            catch (Exception ex)
            {
                throw new Exception(APICobranca_ErrosHelper.AjustaMensagemErro(ex.Message), ex);
            }
        }

        /// <summary>
        /// Builds a fresh list on each call, with x-api-key set to TokenBasic and context fixed to
        /// COBRANCA.
        /// </summary>
        public List<ParameterHeader> ParametrosHeaderAPICobranca()
        {
            var headers = new List<ParameterHeader>();

            /* Required */
            var tokenBasic = new ParameterHeader();
            tokenBasic.Name = "x-api-key";
            tokenBasic.Value = configuracao.TokenBasic;
            headers.Add(tokenBasic);

            var context = new ParameterHeader();
            context.Name = "context";
            context.Value = "COBRANCA";
            headers.Add(context);

            return headers;
        }

        /// <summary>
        /// Returns string.Empty on success and error text on any failure, so callers must check the
        /// result. TokenAPIPix keeps its previous value when the call fails.
        /// </summary>
        public string SolicitarTokenAcessoPix()
        {
            try
            {
                // The Basic value is Base64 of the ASCII bytes of "id:secret". Encoding.ASCII
                // turns non-ASCII characters into question marks.
                byte[] cliIDSecret = System.Text.Encoding.ASCII.GetBytes($"{configuracao.ClientIDPix}:{configuracao.ClientSecretPix}");
                var Url = $"{configuracao.BaseURLPix}";

                Comunicacao comunicacao = new Comunicacao(Url, "/oauth/token?grant_type=client_credentials").asAuthenticationHeaderBasic(Convert.ToBase64String(cliIDSecret));
                comunicacao = comunicacao.asCertificado(configuracao.Certificado);

                var login = new Model.Login();
                // Space-separated scopes for reading and writing charges, Pix and webhooks.
                login.scope = "cob.read cob.write pix.read pix.write webhook.read webhook.write";
                var parametros = JsonHelper.SerializeObject(login);

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                var result = comunicacao.asMediaType("application/x-www-form-urlencoded").PostJsonAsync(parametros);
                var resultado = JsonHelper.DeserializeObject<Model.LoginResponse>(result);
                configuracao.TokenAPIPix = resultado.access_token;
            }
            catch (Exception ex)
            {
                // Any exception, including a failed reply deserialization, becomes a returned
                // message instead of being rethrown.
                return Pix_ErrosHelper.DesserializarErro(ex.Message);
            }

            return String.Empty;
        }
    }
}
