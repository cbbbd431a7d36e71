/*
 * Fetches customer data from the "cliente" endpoint with a GET carrying a Bearer token and returns
 * the reply deserialized into Model.ClienteConsultaResponse. A token error triggers one renewal
 * through Login and one more pass; any other error is rethrown with only its message.
 */
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model;
using System;
using System.Collections.Generic;
using Evvavex.Serialization.Json;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;

namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay
{
    internal class ConsultarCliente
    {
        private Configuracao configuracao;
        internal ConsultarCliente(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        /// <summary>
        /// Unlike the list queries, the reply is returned whole without checking its data. filtros,
        /// which may be null, goes to GetAsync as is.
        /// </summary>
        internal Model.ClienteConsultaResponse Consultar(Dictionary<string, object> filtros = null)
        {
            Comunicacao comunicacao = new Comunicacao(configuracao.BaseURL, "cliente", "");
            ParameterHeader ph = new ParameterHeader();

            Model.ClienteConsultaResponse consultaBoletoResponse = new Model.ClienteConsultaResponse();

            bool loginSucesso = false;
            int count = 0;
            do
            {
                count++;
                try
                {
                    ph.Name = "Authorization";
                    // Rebuilt on each pass, so a repeat after a renewal reads
                    // configuracao.TokenAPI again.
                    ph.Value = "Bearer " + this.configuracao.TokenAPI;
                    comunicacao = comunicacao.asParameterHeader(ph);
                    string retorno = comunicacao.GetAsync(filtros);
                    // Set before deserializing, so if parsing the reply fails, the loop makes no
                    // second pass.
                    loginSucesso = true;
                    consultaBoletoResponse = JsonHelper.DeserializeObject<Model.ClienteConsultaResponse>(retorno);
                    
                }
                catch (Exception ex)
                {
                    try
                    {
                        Model.Error error = new Model.Error();
                        try
                        {
                            // If ex.Message is not a JSON error body, the original message is
                            // rethrown.
                            error = JsonHelper.DeserializeObject<Model.Error>(ex.Message);
                        }
                        catch (Exception)
                        {
                            throw new Exception(ex.Message);
                        }

                        // Only messages that mention an expired or missing token are retried, once;
                        // any other error is rethrown with its message only.
                        if (count <= 1 && (error.error.ToLower().Contains("token expirado") ||
                            error.error.ToLower().Contains("token não fornecido") ||
                            error.error.ToLower().Contains("token_not_provided") ||
                            error.error.ToLower().Contains("token_expired")))
                            new Login(configuracao).SolicitarTokenAcesso();
                        else
                            throw new Exception(error.error);
                    }
                    catch (Exception ex2)
                    {
                        // Every error leaves as a new Exception holding just the message, with no
                        // inner exception.
                        throw new Exception(ex2.Message);
                    }
                }
            } while (!loginSucesso && count <= 1);
            return consultaBoletoResponse;
        }
    }
}
