/*
 * Lists slip credits from the "credito/boletos" endpoint and returns, for each credit, a
 * ConsultarCreditoBoletoResponse holding only its transaction ID. ConsultarBoleto calls it with
 * filtrar_credito_id to fill a slip's IDTransacao. The request carries a Bearer token from the
 * configuration. A token error triggers one renewal through Login and one retry; other errors are
 * rethrown with their message only.
 */
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using System;
using System.Collections.Generic;
using Evvavex.Serialization.Json;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Evvavex.Util;

namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay
{
    internal class ConsultarCreditoBoleto
    {
        private Configuracao configuracao;
        public ConsultarCreditoBoleto(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        /// <summary>
        /// Returns one entry per item in data, in reply order, or an empty list when data is empty.
        /// ConsultarBoleto uses only the first entry.
        /// </summary>
        internal List<ConsultarCreditoBoletoResponse> Consultar(Dictionary<string, object> filtros = null)
        {
            Comunicacao comunicacao = new Comunicacao(configuracao.BaseURL, "credito/boletos", "");
            ParameterHeader ph = new ParameterHeader();

            List<ConsultarCreditoBoletoResponse> lstConsultaCreditoBoletoResponse = new List<ConsultarCreditoBoletoResponse>();

            bool loginSucesso = false;
            int count = 0;
            do
            {
                count++;
                try
                {
                    ph.Name = "Authorization";
                    ph.Value = "Bearer " + this.configuracao.TokenAPI;
                    // The header is rebuilt from configuracao.TokenAPI on each pass, so the retry
                    // after a renewal sends the current value.
                    comunicacao = comunicacao.asParameterHeader(ph);
                    string retorno = comunicacao.GetAsync(filtros);
                    // Set before parsing, so a failure while reading the reply does not lead to a
                    // second pass.
                    loginSucesso = true;
                    Model.ConsultarCreditoBoletoResponse consultaCreditoBoletoResponse = JsonHelper.DeserializeObject<Model.ConsultarCreditoBoletoResponse>(retorno);
                    // With no data, the loop ends because loginSucesso is true, and the method
                    // returns the empty list at its end.
                    if (consultaCreditoBoletoResponse.data.Count > 0)
                    {
                        foreach (var item in consultaCreditoBoletoResponse.data)
                        {
                            lstConsultaCreditoBoletoResponse.Add(new ConsultarCreditoBoletoResponse
                            {
                                IDTransacao = ConversorHelper.Int(item.credito_transacao_id)
                            });
                        }
                        return lstConsultaCreditoBoletoResponse;
                    }
                }
                catch (Exception ex)
                {
                    try
                    {
                        Model.Error error = new Model.Error();
                        try
                        {
                            // If ex.Message is not a JSON error body, its original text is
                            // rethrown.
                            error = JsonHelper.DeserializeObject<Model.Error>(ex.Message);
                        }
                        catch (Exception)
                        {
                            throw new Exception(ex.Message);
                        }

                        // A recognized token error renews the token through Login and repeats the
                        // request once; any other error, or a token error on the repeat, is rethrown.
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
                        // Rewraps every error as a new Exception with only the message text.
                        throw new Exception(ex2.Message);
                    }
                }
            } while (!loginSucesso && count <= 1);
            return lstConsultaCreditoBoletoResponse;
        }
    }
}
