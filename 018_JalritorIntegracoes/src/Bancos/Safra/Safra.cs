/*
 * Gets a Safra OAuth token and exposes Safra slip issuing. Login posts the configured login,
 * password and application key as a password-grant form and turns the reply into an Autenticacao.
 * Safra passes GerarBoleto through to a per-call Safra.Boleto.Boleto built from the same
 * configuracao. ConsultarBoleto always throws.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Bancos.Safra.Model;
using Jalritor.Util.API;
using System;
using System.Collections.Generic;
using System.Net;

namespace Jalritor.Integracoes.Bancos.Safra
{
    public sealed class Login
    {        
        public Entidades.Configuracao configuracao { get; private set; }

        public Login(Entidades.Configuracao configuracao)
        {            
            this.configuracao = configuracao;         
        }

        public Entidades.Autenticacao GerarChaveTransacao()
        {
            try
            {
                // ServicePointManager.SecurityProtocol is process-wide, so this also affects every
                // later connection in the process.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                Comunicacao comunicacao = new Comunicacao(this.configuracao.URLAPIOAuth, "/token", "");
                // Login and password are URL encoded before being joined.
                string data = "username=" + Uri.EscapeDataString(this.configuracao.Login) + "&client_id=" + this.configuracao.DeveloperApplicationKey + "&password=" + Uri.EscapeDataString(this.configuracao.Senha) + "&grant_type=password";

                // The body is form-encoded text, not JSON, so the media type is set before
                // posting.
                string content = comunicacao.asMediaType("application/x-www-form-urlencoded").PostJsonAsync(data);
                Model.LoginResponse response = JsonHelper.DeserializeObject<Model.LoginResponse>(content);

                Entidades.Autenticacao entidade = new Entidades.Autenticacao();
                entidade.ChaveTransacao = response.access_token;
                entidade.AtualizacaoChaveTransacao = response.refresh_token;
                // Expiry is taken from the local clock when the reply arrives, e.g. expires_in
                // 3600 gives one hour from now.
                entidade.DataExpiracaoChaveTransacao = DateTime.Now.AddSeconds(response.expires_in);

                return entidade;
            }
            catch (Exception ex)
            {
                // Keeps the message and puts the original exception inside as the inner exception.
                throw new Exception(ex.Message, ex);
            }
        }
    }

    public sealed class Safra
    {
        public Entidades.Configuracao configuracao {get; private set;}

        public Safra(Entidades.Configuracao configuracao)
        {            
            this.configuracao = configuracao;            
        }

        /// <summary>
        /// Each call builds a new Safra.Boleto.Boleto, so no state is kept between slips.
        /// </summary>
        public Entidades.Boleto GerarBoleto(Entidades.Boleto boleto)
        {
            return new Jalritor.Integracoes.Bancos.Safra.Boleto.Boleto(this.configuracao).Emitir(boleto);
        }

        /// <summary>
        /// Always throws, so callers must handle this as unsupported and not as an empty result.
        /// </summary>
        public List<Entidades.ConsultarBoletoResponse> ConsultarBoleto(Dictionary<string, object> filtros)
        {
            throw new System.Exception("O Banco Safra não disponibiliza uma API para consulta de pagamentos de boletos em lote, dessa forma esse recurso não está disponível. Realize o procedimento via arquivo CNAB.");
        }
        
    }
}
