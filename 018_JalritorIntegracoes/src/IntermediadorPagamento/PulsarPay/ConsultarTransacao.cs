/*
 * Lists account transactions from the "transacao" endpoint and maps each one into a
 * ConsultarTransacaoResponse with ID, date, description, amount, fee and operation type.
 * ConsultarTransferencia calls it with filtrar_transacao_id and reads only the fee of the first
 * result. Requests carry a Bearer token. A token error leads to one renewal through Login and one
 * more pass; other errors are rethrown with only their message.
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
    internal class ConsultarTransacao
    {
        private Configuracao configuracao;
        public ConsultarTransacao(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        /// <summary>
        /// Returns the mapped items in reply order, or an empty list when data is empty. It makes
        /// at most two passes.
        /// </summary>
        internal List<ConsultarTransacaoResponse> Consultar(Dictionary<string, object> filtros = null)
        {
            Comunicacao comunicacao = new Comunicacao(configuracao.BaseURL, "transacao", "");
            ParameterHeader ph = new ParameterHeader();

            List<ConsultarTransacaoResponse> lstConsultarTransacaoResponse = new List<ConsultarTransacaoResponse>();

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
                    // Set before parsing, so a failure while reading or mapping the reply does not
                    // cause a second pass.
                    loginSucesso = true;
                    Model.ConsultarTransacaoResponse consultaTransacaoResponse = JsonHelper.DeserializeObject<Model.ConsultarTransacaoResponse>(retorno);
                    // An empty data list leaves the loop and ends at the final return with an
                    // empty list.
                    if (consultaTransacaoResponse.data.Count > 0)
                    {
                        foreach (var item in consultaTransacaoResponse.data)
                        {
                            lstConsultarTransacaoResponse.Add(new ConsultarTransacaoResponse
                            {
                                IDTransacao = item.transacao_id,
                                Data = ConversorHelper.Date(FormatHelper.Data(item.transacao_executado, FormatHelper.FormatData.yyyy_MM_dd_ComHyfen)),
                                Historico = item.transacao_subtipo_descricao,
                                Valor = ConversorHelper.Decimal_SeparadorPonto(item.transacao_valor),
                                ValorTarifa = ConversorHelper.Decimal_SeparadorPonto(item.transacao_taxa),
                                TipoOperacao = EnumHelper.RetornaEnum<TipoDeOperacao>(item.transacao_tipo_id)
                            });
                        }
                        return lstConsultarTransacaoResponse;
                    }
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

                        // Token errors renew the token once and retry; a repeated token error or
                        // any other error ends the query with an exception.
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
                        // Rewraps every error as a new Exception carrying only the message.
                        throw new Exception(ex2.Message);
                    }
                }
            } while (!loginSucesso && count <= 1);
            return lstConsultarTransacaoResponse;
        }
    }
}
