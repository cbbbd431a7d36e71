/*
 * Lists transfers from the "transferencia" endpoint and returns, for each one, its status,
 * transfer ID, transaction ID and fee. The fee is looked up through ConsultarTransacao only for
 * finished transfers with a transaction ID above 0, which costs one extra request per such
 * transfer. The request carries a Bearer token from the configuration. A token error leads to one
 * renewal through Login and one more pass; any other error is rethrown with only its message.
 */
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using Evvavex.Serialization.Json;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System;
using System.Collections.Generic;
using System.Linq;
using Evvavex.Util;

namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay
{
    internal class ConsultarTransferencia
    {
        private Configuracao configuracao;

        public ConsultarTransferencia(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        /// <summary>
        /// Returns one entry per item in data, in reply order, or an empty list when data is empty.
        /// filtros may be null and goes to GetAsync unchanged.
        /// </summary>
        internal List<ConsultarTransferenciaResponse> Consultar(Dictionary<string, object> filtros = null)
        {
            Comunicacao comunicacao = new Comunicacao(this.configuracao.BaseURL, "transferencia", "");
            ParameterHeader ph = new ParameterHeader();

            List<ConsultarTransferenciaResponse> lista = new List<ConsultarTransferenciaResponse>();
            Model.DataTransferenciaResponse transferenciaResponse = new Model.DataTransferenciaResponse();

            bool loginSucesso = false;
            int count = 0;
            do
            {
                count++;
                try
                {
                    ph.Name = "Authorization";
                    ph.Value = "Bearer " + this.configuracao.TokenAPI;
                    // The header is rebuilt from configuracao.TokenAPI on each pass, so the pass
                    // after a renewal sends the token again.
                    comunicacao = comunicacao.asParameterHeader(ph);
                    string retorno = comunicacao.GetAsync(filtros);
                    // Set before parsing, so a failure while reading or mapping the reply ends the
                    // loop without a second pass.
                    loginSucesso = true;
                    Model.ConsultarTransferenciaResponse consultarTransferenciaResponse = JsonHelper.DeserializeObject<Model.ConsultarTransferenciaResponse>(retorno);
                    StatusTransferencia statusTransferencia = StatusTransferencia.Pendente;

                    List<ConsultarTransacaoResponse> lstConsultarTransacaoResponse = new List<ConsultarTransacaoResponse>();
                    Dictionary<string, object> _filtros = null;
                    int idTransacao = 0;
                    Decimal taxaTransferencia = 0;
                    if (consultarTransferenciaResponse.data.Count > 0)
                    {
                        foreach (var item in consultarTransferenciaResponse.data)
                        {
                            // Each element of data is deserialized on its own into
                            // Model.DataTransferenciaResponse before its status and IDs are read.
                            transferenciaResponse = JsonHelper.DeserializeObject<Model.DataTransferenciaResponse>(item);
                            statusTransferencia = EnumHelper.RetornaEnum<StatusTransferencia>(transferenciaResponse.transferencias_status_id);

                            // transferencia_transacao_id goes through ConversorHelper.Int. The fee
                            // is reset next, so one transfer's fee never carries into the next
                            // entry.
                            idTransacao = ConversorHelper.Int(transferenciaResponse.transferencia_transacao_id);
                            taxaTransferencia = 0;
                            // Only a finished transfer with a positive transaction ID triggers a
                            // fee lookup. A pending transfer, or a finished one with transaction
                            // ID 0, gets TaxaTransferencia 0 with no request. A finished one with
                            // ID 42 sends filtrar_transacao_id=42 and takes the first
                            // transaction's ValorTarifa.
                            if (statusTransferencia == StatusTransferencia.Finalizado && idTransacao > 0)
                            {
                                //Consulta taxa da transacao 
                                _filtros = new Dictionary<string, object>();
                                _filtros.Add("filtrar_transacao_id", idTransacao);
                                // The nested query has its own token renewal and retry; an empty
                                // result leaves the fee at 0.
                                lstConsultarTransacaoResponse = new ConsultarTransacao(this.configuracao).Consultar(_filtros);
                                if (lstConsultarTransacaoResponse.Count > 0)
                                    taxaTransferencia = lstConsultarTransacaoResponse.FirstOrDefault().ValorTarifa;
                            }
                            lista.Add(new ConsultarTransferenciaResponse()
                            {
                                StatusTransferencia = statusTransferencia,
                                IDTransferencia = transferenciaResponse.transferencia_id,
                                IDTransacao = idTransacao,
                                TaxaTransferencia = taxaTransferencia
                            });
                        }
                        return lista;
                    }
                }
                catch (Exception ex)
                {
                    try
                    {
                        Model.Error error = new Model.Error();
                        try
                        {
                            // If ex.Message does not deserialize into Model.Error, the original
                            // text is rethrown.
                            error = JsonHelper.DeserializeObject<Model.Error>(ex.Message);
                        }
                        catch (Exception)
                        {
                            throw new Exception(ex.Message);
                        }

                        // The token texts are checked only on the first pass (count 1). A token
                        // error on the second pass falls to the else branch and is rethrown.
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
                        // Rewraps every error as a new Exception with only the message text, so
                        // callers lose the original exception type.
                        throw new Exception(ex2.Message);
                    }
                }
            } while (!loginSucesso && count <= 1);

            // Reached when the response has no data.
            return lista;
        }
    }
}
