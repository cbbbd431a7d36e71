/*
 * Registers and removes the webhook URL for the configured Pix key. When the payment intermediary
 * is ModoBank, both operations hand over to Integracoes.Webhook.Webhook with a configuration
 * copied from this one. Otherwise they send a PUT or DELETE to a bank-specific path and run the
 * same two-pass loop as the charge calls, calling Pix.SolicitarTokenAcesso on authorization-type
 * errors. Outside ModoBank, each returns true once a request completes without an exception, false
 * after two authorization-type failures, and throws on anything else.
 */
using Evvavex.Serialization.Json;
using System;
using System.Net;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.UI;
using Newtonsoft.Json;
using Jalritor.Integracoes.Bancos.Pix.Webhook.Model;

namespace Jalritor.Integracoes.Bancos.Pix.Webhook
{
    public class Webhook
    {
        /// <summary>
        /// Passed to the Pix instance created for a token refresh; each pass reads TokenAPIPix from
        /// it again.
        /// </summary>
        private Configuracao configuracao;

        public Webhook(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        public bool Cadastrar()
        {
            string jsonRequest = string.Empty;
            
            // A null settings object makes JsonConvert use its default settings.
            JsonSerializerSettings settings = null;
            RequestCadastro requestCadastro = new RequestCadastro();
            requestCadastro.webhookUrl = configuracao.UrlWebhook;

            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            string api = string.Empty;

            // The ModoBank route returns the delegate's result directly and uses none of the path
            // or retry logic below.
            if (configuracao.TipoDeIntermediadorPagamento == IntermediadorPagamento.Entidades.TipoDeIntermediadorPagamento.ModoBank) {

                var resposta = new Integracoes.Webhook.Webhook(PegarConfiguracaoIntermediadorPagamento()).Registrar(configuracao.UrlWebhook);

                return resposta;

            } else
            {

                // Default path for banks with no branch below, BCOOURINVEST among them.
                api = "/api/v2/webhook/" + configuracao.ChavePix;


                // BCODOBRASIL always gets the v2 webhook path here, whatever VersaoAPIPixBB holds.
                if (configuracao.Banco == BancoHelper.NumeroBanco.BCODOBRASIL)
                {
                    api = "/pix/v2/webhook/" + configuracao.ChavePix;
                    api += "?gw-dev-app-key=" + configuracao.DeveloperApplicationKeyPix;
                }
                else if (configuracao.Banco == BancoHelper.NumeroBanco.BCODOESTADODORS)
                    api = "/v2/webhook/" + configuracao.ChavePix;
                else if (configuracao.Banco == BancoHelper.NumeroBanco.PERNAMBUCANASFINANCCFI)
                    api = "/webhook/" + configuracao.ChavePix;

                Comunicacao comunicacao = new Comunicacao(configuracao.BaseURLPix, api, "");

                jsonRequest = JsonConvert.SerializeObject(requestCadastro, settings);


                bool cadastrado = false;
                int tentativas = 0;
                // At most two passes, as in the charge calls: an authorization-type failure
                // refreshes the token and retries once.
                do
                {
                    comunicacao = comunicacao.asAuthenticationHeaderBaerer(configuracao.TokenAPIPix).asCertificado(configuracao.Certificado);
                    tentativas++;

                    try
                    {
                        // The reply body is not inspected; completing without an exception counts
                        // as registered.
                        string jsonRetorno = comunicacao.PutJsonAsync(jsonRequest);
                        cadastrado = true;
                    }
                    catch (Exception Ex)
                    {
                        // Unlike the charge calls, "nao autorizado" is not in this list, so that
                        // message ends in the generic exception.
                        if (Ex.Message.ToLower().Contains("acessonegado") ||
                            Ex.Message.ToLower().Contains("requisicaoinvalida") ||
                            Ex.Message.ToLower().Contains("credentials must be provided") ||
                            Ex.Message.ToLower().Contains("bad credentials") ||
                            (string.IsNullOrWhiteSpace(Ex.Message) && configuracao.Banco == BancoHelper.NumeroBanco.BCOOURINVEST) ||
                            Ex.Message.ToLower().Contains("acesso negado") ||
                            Ex.Message.ToLower().Contains("cannot convert access token to json") ||
                            Ex.Message.ToLower().Contains("unauthorized"))
                        {
                            new Pix(configuracao).SolicitarTokenAcesso();
                        }
                        else
                        {
                            // Certificate and database messages get their own wording; the rest
                            // goes through ErrosHelper.DesserializarErro.
                            if (Ex.Message.ToLower().Contains("ssl with client authentication is required") || Ex.Message.ToLower().Contains("you don't have permission to access"))
                                throw new Exception("Certificado não encontrado ou inválido: " + ErrosHelper.DesserializarErro(Ex.Message));
                            else if (Ex.Message.ToLower().Contains("erro na comunicacao com o banco de dados"))
                                throw new Exception("Problema na comunicação com a API do Pix. Possível instabilidade no serviço.");
                            else
                                throw new Exception(ErrosHelper.DesserializarErro(Ex.Message));
                        }
                    }
                }
                while (!cadastrado && tentativas <= 1);

                // False only when both passes ended in an authorization-type failure.
                return cadastrado;
            }
        }

        /// <summary>
        /// Copies certificate, base URL, client id and secret, Pix key and environment into the
        /// intermediary's configuration type, and fixes the integrator to ModoBank.
        /// </summary>
        private Integracoes.CobrancaPix.Entidades.Configuracao PegarConfiguracaoIntermediadorPagamento()
        {
            var configuracao = new Integracoes.CobrancaPix.Entidades.Configuracao();
            configuracao.Certificado = this.configuracao.Certificado;
            configuracao.URL = this.configuracao.BaseURLPix;
            configuracao.ClientID = this.configuracao.ClientIDPix;
            configuracao.ClientSecret = this.configuracao.ClientSecretPix;
            configuracao.ChavePix = this.configuracao.ChavePix;
            configuracao.TipoIntegradorCobrancaPix = Integracoes.CobrancaPix.Entidades.TipoIntegradorCobrancaPix.ModoBank;
            configuracao.TipoAmbiente = this.configuracao.Ambiente;

            return configuracao;
        }

        /// <summary>
        /// Mirrors Cadastrar with a DELETE on the same webhook path; the ModoBank route again
        /// returns the delegate's result.
        /// </summary>
        public bool Cancelar()
        {
            RequestCadastro requestCadastro = new RequestCadastro();
            requestCadastro.webhookUrl = configuracao.UrlWebhook;

            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;


            // Assigned before the branch, so banks without a case below keep this default; the
            // ModoBank route never uses it.
            string api = "/api/v2/webhook/" + configuracao.ChavePix;

            if (configuracao.TipoDeIntermediadorPagamento == IntermediadorPagamento.Entidades.TipoDeIntermediadorPagamento.ModoBank)
            {

                var resposta = new Integracoes.Webhook.Webhook(PegarConfiguracaoIntermediadorPagamento()).Cancelar();

                return resposta;

            }else
            {
                if (configuracao.Banco == BancoHelper.NumeroBanco.BCODOBRASIL)
                {
                    api = "/pix/v2/webhook/" + configuracao.ChavePix;
                    api += "?gw-dev-app-key=" + configuracao.DeveloperApplicationKeyPix;
                }
                else if (configuracao.Banco == BancoHelper.NumeroBanco.BCODOESTADODORS)
                    api = "/v2/webhook/" + configuracao.ChavePix;
                else if (configuracao.Banco == BancoHelper.NumeroBanco.PERNAMBUCANASFINANCCFI)
                    api = "/webhook/" + configuracao.ChavePix;

                Comunicacao comunicacao = new Comunicacao(configuracao.BaseURLPix, api, "");

                bool deletado = false;
                int tentativas = 0;
                do
                {
                    comunicacao = comunicacao.asAuthenticationHeaderBaerer(configuracao.TokenAPIPix).asCertificado(configuracao.Certificado);
                    tentativas++;

                    try
                    {
                        // The reply body is ignored; any reply that comes back without an
                        // exception counts as deleted.
                        string jsonRetorno = comunicacao.DeleteAsync();
                        deletado = true;
                    }
                    catch (Exception Ex)
                    {
                        if (Ex.Message.ToLower().Contains("acessonegado") ||
                            Ex.Message.ToLower().Contains("requisicaoinvalida") ||
                              Ex.Message.ToLower().Contains("credentials must be provided") ||
                            Ex.Message.ToLower().Contains("bad credentials") ||
                            (string.IsNullOrWhiteSpace(Ex.Message) && configuracao.Banco == BancoHelper.NumeroBanco.BCOOURINVEST) ||
                            Ex.Message.ToLower().Contains("acesso negado") ||
                            Ex.Message.ToLower().Contains("cannot convert access token to json") ||
                            Ex.Message.ToLower().Contains("unauthorized"))
                        {
                            new Pix(configuracao).SolicitarTokenAcesso();
                        }
                        else
                        {
                            if (Ex.Message.ToLower().Contains("ssl with client authentication is required") || Ex.Message.ToLower().Contains("you don't have permission to access"))
                                throw new Exception("Certificado não encontrado ou inválido: " + ErrosHelper.DesserializarErro(Ex.Message));
                            else if (Ex.Message.ToLower().Contains("erro na comunicacao com o banco de dados"))
                                throw new Exception("Problema na comunicação com a API do Pix. Possível instabilidade no serviço.");
                            else
                                throw new Exception(ErrosHelper.DesserializarErro(Ex.Message));
                        }
                    }
                }
                while (!deletado && tentativas <= 1);

                return deletado;
            }
        }

    }
}
