/*
 * Obtains OAuth access tokens for two bank APIs. GerarChaveTransacaoBoleto posts a jwt-bearer
 * assertion built by JsonWebSignature and returns an Autenticacao that expires 30 minutes later.
 * SolicitarTokenAcesso makes a client_credentials request with Basic auth and a client
 * certificate, and writes the token into the shared configuracao instead of returning it. The
 * constructor checks the Pix credentials only when a Pix base URL is set.
 */
using Newtonsoft.Json.Linq;
using Jalritor.Integracoes.Bancos.Bradesco.Model;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.API.Exceptions;
using System;
using System.Net;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Text;

namespace Jalritor.Integracoes.Bancos.Bradesco
{
   public  class Login
    {
        /// <summary>
        /// Kept by reference, so SolicitarTokenAcesso's write to TokenAPIPix is visible to anyone
        /// holding the same Configuracao.
        /// </summary>
        Configuracao configuracao;
        /// <summary>
        /// Instancia um novo Bradesco
        /// </summary>
        /// <param name="configuracao">Tokens de acesso e API</param>
        internal Login(Configuracao configuracao)
        {
            this.configuracao = configuracao;

            // A blank or whitespace-only BaseURLPix skips the check. The id and secret use
            // IsNullOrEmpty, so whitespace-only values pass.
            if (!string.IsNullOrWhiteSpace(this.configuracao.BaseURLPix) && (string.IsNullOrEmpty(this.configuracao.ClientIDPix) || string.IsNullOrEmpty(this.configuracao.ClientSecretPix)))
                throw new Exception("Dados de acesso ao Pix Bradesco não foram informados no cadastro do banco!");

        }

        /// <summary>
        /// Gera o Token referente a Emissão de boleto
        /// </summary>
        /// <returns></returns>
        public Autenticacao GerarChaveTransacaoBoleto()
        {
            try
            {

                var bodyRequisicao = string.Empty;

                var jwt = new JsonWebSignature(configuracao);
                var informacoesToken = jwt.GerarJSONWebSignature();
                // The form body appends the assertion as-is, with no URL encoding.
                bodyRequisicao = "grant_type=urn:ietf:params:oauth:grant-type:jwt-bearer&assertion=" + informacoesToken;

                var baseUrl = configuracao.URLAPIOAuth;

                var rota = "/token";

                var conexao = (new Comunicacao(baseUrl, rota, string.Empty)).asMediaType("application/x-www-form-urlencoded");
                // ServicePointManager is process-wide, so this forces TLS 1.2 on every later
                // connection in the process, not only this one.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                var response = conexao.PostJsonAsync(bodyRequisicao);

                //converte para o tipo esperado
                var responseObject = Evvavex.Serialization.Json.JsonHelper.DeserializeObject<LoginResponse>(response);

                Autenticacao autenticacao = new Autenticacao();
                autenticacao.ChaveTransacao = responseObject.access_token;
                // Jti and Timestamp are copied from configuracao.Autenticacao, not from the
                // response.
                autenticacao.Jti = configuracao.Autenticacao.Jti;
                autenticacao.Timestamp = configuracao.Autenticacao.Timestamp;

                //usar tempo definido de acordo com a bradesco
                autenticacao.DataExpiracaoChaveTransacao = DateTime.Now.AddSeconds(1800);
                return autenticacao;
            }
            catch (RequestException ex)
            {
                // Both handlers rethrow with an adjusted message and keep the original as the
                // inner exception.
                throw new Exception(ErrosHelper.AjustaMensagemErro(ex.Message), ex);
            }
            catch (Exception ex)
            {
                throw new Exception(ErrosHelper.AjustaMensagemErro(ex.Message), ex);
            }
        }
        /// <summary>
        /// Solicita o token de acesso a API Pix
        /// </summary>
        /// <returns></returns>
        public string SolicitarTokenAcesso()
        {
            // Joins "id:secret" as ASCII for Base64. For example, "a" and "b" give "a:b", which
            // encodes to "YTpi".
            var stringBase64 = Encoding.ASCII.GetBytes(configuracao.ClientIDPix + ":" + configuracao.ClientSecretPix);
            var baseURI = configuracao.BaseURLPix;


            var conexao = new Comunicacao(baseURI, "/auth/server/oauth/token", "").asAuthenticationHeaderBasic(Convert.ToBase64String(stringBase64));

            // Each as* call returns a connection, so the result is reassigned before the next
            // call.
            conexao = conexao.asCertificado(configuracao.Certificado);
            conexao = conexao.asMediaType("application/x-www-form-urlencoded");

            try
            {
                var body = "grant_type=client_credentials";
                var response = conexao.PostJsonAsync(body);

                var resultado = Evvavex.Serialization.Json.JsonHelper.DeserializeObject<LoginResponse>(response);

                configuracao.TokenAPIPix = resultado.access_token;

            }
            catch (Exception ex)
            {

                // Any failure, including a deserialization failure, is returned as error text
                // rather than thrown.
                return Jalritor.Integracoes.Bancos.Pix.ErrosHelper.DesserializarErro(ex.Message);
            }
            // An empty string means success; the token is then read from configuracao.TokenAPIPix.
            return string.Empty;
        }
    }
}
