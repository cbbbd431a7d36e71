/*
 * Lists payment slips from the "boleto/listar" endpoint and turns each returned item into a
 * ConsultarBoletoResponse. Both Consultar overloads send a GET with a Bearer header built from
 * configuracao.TokenAPI and deserialize the reply. For every slip with a positive
 * boleto_credito_id they make one more request through ConsultarCreditoBoleto to fill IDTransacao.
 * The second overload repeats the GET once per status ID and merges the results into one list. An
 * error whose message is a JSON error naming an expired or missing token causes one call to
 * Login.SolicitarTokenAcesso and one more pass; any other error is rethrown as a new Exception
 * carrying only the message.
 */
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using System;
using System.Collections.Generic;
using Evvavex.Serialization.Json;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System.Linq;
using Evvavex.Util;

namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay
{
    internal class ConsultarBoleto
    {
        /// <summary>
        /// Read on every pass for BaseURL and TokenAPI, and handed on to ConsultarCreditoBoleto and
        /// Login, so all of them share this one instance.
        /// </summary>
        private Configuracao configuracao;
        public ConsultarBoleto(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        /// <summary>
        /// Makes at most two passes: the first, and a second only after a token renewal. Returns
        /// the mapped slips when data holds items, and an empty list when the reply has no data.
        /// filtros may be null and is passed to GetAsync unchanged.
        /// </summary>
        internal List<ConsultarBoletoResponse> Consultar(Dictionary<string, object> filtros = null)
        {
            Comunicacao comunicacao = new Comunicacao(configuracao.BaseURL, "boleto/listar", "");
            ParameterHeader ph = new ParameterHeader();

            List<ConsultarBoletoResponse> lstConsultaBoletoResponse= new List<ConsultarBoletoResponse>();
            Model.BoletoResponse boletoResponse = new Model.BoletoResponse();

            // loginSucesso turns true as soon as GetAsync returns, and count limits the loop. With
            // count at 1 a failed pass may repeat; at 2 the loop ends, so a renewal happens no
            // more than once.
            bool loginSucesso = false;
            int count = 0;
            do
            {
                count++;
                try
                {
                    // The header is rebuilt from configuracao.TokenAPI at the start of each pass,
                    // so the repeat after a renewal reads the token again instead of reusing the
                    // first value.
                    ph.Name = "Authorization";
                    ph.Value = "Bearer " + this.configuracao.TokenAPI;
                    comunicacao = comunicacao.asParameterHeader(ph);
                    string retorno = comunicacao.GetAsync(filtros);
                    // Set before parsing, so a failure while reading or mapping the reply does not
                    // lead to another pass, even if the catch treats it as a token error.
                    loginSucesso = true;
                    Model.ConsultarBoletoResponse consultaBoletoResponse = JsonHelper.DeserializeObject<Model.ConsultarBoletoResponse>(retorno);
                    Dictionary<string, object> filtro = null;
                    List<ConsultarCreditoBoletoResponse> consultarCreditoBoletoResponse = new List<ConsultarCreditoBoletoResponse>();
                    int idTransacao = 0;
                    // An empty data list skips the mapping and leaves the loop, ending at the
                    // final return with an empty list.
                    if (consultaBoletoResponse.data.Count > 0)
                    {
                        foreach (var item in consultaBoletoResponse.data)
                        {
                            // Each element of data is deserialized on its own into
                            // Model.BoletoResponse before its fields are read.
                            boletoResponse = JsonHelper.DeserializeObject<Model.BoletoResponse>(item);
                            // Reset per slip so a slip without a credit does not inherit the
                            // previous slip's transaction ID.
                            idTransacao = 0;
                            // Only a credit ID above 0 triggers the extra request.
                            // boleto_credito_id 0 gives IDTransacao 0 with no call, while 57 sends
                            // filtrar_credito_id=57 and takes the IDTransacao of the first credit
                            // returned.
                            if (boletoResponse.boleto_credito_id > 0)
                            {
                                //Consulta id da transacao
                                filtro = new Dictionary<string, object>();
                                filtro.Add("filtrar_credito_id", boletoResponse.boleto_credito_id);
                                // The nested query has its own token renewal and retry; an empty
                                // result leaves IDTransacao at 0.
                                consultarCreditoBoletoResponse = new ConsultarCreditoBoleto(this.configuracao).Consultar(filtro);
                                if (consultarCreditoBoletoResponse.Count > 0)
                                    idTransacao = consultarCreditoBoletoResponse.FirstOrDefault().IDTransacao;
                            }
                            // Valor is converted from the text form of boleto_valor, while the
                            // other amounts go straight to Decimal_SeparadorPonto. DataTarifa is
                            // filled from the payment date, and Ocorrencia from boleto_status_id.
                            lstConsultaBoletoResponse.Add(new ConsultarBoletoResponse
                            {
                                Ocorrencia = EnumHelper.RetornaEnum<TipoDeOcorrencia>(boletoResponse.boleto_status_id),
                                Cliente = boletoResponse.cliente_nome_unificado,
                                NossoNumero = boletoResponse.boleto_nosso_numero,
                                Valor = ConversorHelper.Decimal_SeparadorPonto(boletoResponse.boleto_valor.ToString()),
                                ValorRecebido = ConversorHelper.Decimal_SeparadorPonto(boletoResponse.boleto_valor_pago),
                                Juro = ConversorHelper.Decimal_SeparadorPonto(boletoResponse.boleto_juros),
                                Multa = ConversorHelper.Decimal_SeparadorPonto(boletoResponse.boleto_multa),
                                Desconto = ConversorHelper.Decimal_SeparadorPonto(boletoResponse.boleto_desconto),
                                DataVencimento = ConversorHelper.Date(boletoResponse.boleto_vencimento),
                                DataPagamento = ConversorHelper.Date(boletoResponse.boleto_data_pagamento),
                                Tarifa = ConversorHelper.Decimal_SeparadorPonto(boletoResponse.boleto_taxas),
                                DataTarifa = ConversorHelper.Date(boletoResponse.boleto_data_pagamento),
                                IDTransacao = idTransacao,
                                DiasRetencao = boletoResponse.boleto_retencao
                            });
                        }
                        // A successful pass with data ends the method here.
                        return lstConsultaBoletoResponse;
                    }
                }
                catch (Exception ex)
                {
                    try
                    {
                        Model.Error error = new Model.Error();
                        try
                        {
                            // ex.Message is parsed as the service's JSON error body. If it does
                            // not deserialize, the original message is rethrown and, through the
                            // outer catch, reaches the caller as a new Exception with the same
                            // text.
                            error = JsonHelper.DeserializeObject<Model.Error>(ex.Message);
                        }
                        catch (Exception)
                        {
                            throw new Exception(ex.Message);
                        }

                        // Only these four token messages (Portuguese and English, compared in
                        // lower case) trigger a renewal; after it the loop repeats. If the second
                        // attempt also fails on the token, the error is rethrown.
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
                        // Rewraps every error from the inner block, so callers get only the
                        // message text, with no inner exception or original type.
                        throw new Exception(ex2.Message);
                    }
                }
            } while (!loginSucesso && count <= 1);
            // Reached when the reply had no data, returning the empty list.
            return lstConsultaBoletoResponse;
        }
        /// <summary>
        /// Works like the other overload, but sends one GET per entry of listStatusID with
        /// filtrar_boleto_status_id set in filtros, and also fills DataRegistro. With listStatusID
        /// [1, 3], two GETs are sent and the slips of status 1 come first in the single list. An
        /// empty listStatusID sends nothing and returns an empty list.
        /// </summary>
        internal List<ConsultarBoletoResponse> Consultar(List<int> listStatusID, Dictionary<string, object> filtros = null)
        {
            Comunicacao comunicacao = new Comunicacao(configuracao.BaseURL, "boleto/listar", "");
            ParameterHeader ph = new ParameterHeader();

            List<ConsultarBoletoResponse> lstConsultaBoletoResponse = new List<ConsultarBoletoResponse>();
            Model.BoletoResponse boletoResponse = new Model.BoletoResponse();

            // A null filtros is replaced so the status key can be added. A non-null one is the
            // caller's own dictionary: it is changed in place and still holds the last status ID
            // when the method returns.
            if (filtros == null)
                filtros = new Dictionary<string, object>();

            bool loginSucesso = false;
            int count = 0;
            do
            {
                count++;
                try
                {
                    ph.Name = "Authorization";
                    ph.Value = "Bearer " + this.configuracao.TokenAPI;
                    comunicacao = comunicacao.asParameterHeader(ph);

                    // Each pass starts from an empty list so a repeated pass does not add the same
                    // slips twice.
                    lstConsultaBoletoResponse.Clear();
                    string retorno = string.Empty;
                    Model.ConsultarBoletoResponse consultaBoletoResponse = new Model.ConsultarBoletoResponse();

                    Dictionary<string, object> filtro = null;
                    List<ConsultarCreditoBoletoResponse> consultarCreditoBoletoResponse = new List<ConsultarCreditoBoletoResponse>();
                    int idTransacao = 0;

                    foreach (int statusID in listStatusID)
                    {
                        // Removing before adding replaces the previous status value, since
                        // Dictionary.Add throws on a duplicate key.
                        if (filtros.ContainsKey("filtrar_boleto_status_id"))
                        {
                            filtros.Remove("filtrar_boleto_status_id");
                        }
                        filtros.Add("filtrar_boleto_status_id", statusID);
                        retorno = comunicacao.GetAsync(filtros);
                        consultaBoletoResponse = JsonHelper.DeserializeObject<Model.ConsultarBoletoResponse>(retorno);
                        
                        // A status with no data adds nothing, and the loop moves on to the next
                        // status.
                        if (consultaBoletoResponse.data.Count > 0)
                        {
                            foreach (var item in consultaBoletoResponse.data)
                            {
                                boletoResponse = JsonHelper.DeserializeObject<Model.BoletoResponse>(item);
                                idTransacao = 0;
                                if (boletoResponse.boleto_credito_id > 0)
                                {
                                    //Consulta id da transacao
                                    filtro = new Dictionary<string, object>();
                                    filtro.Add("filtrar_credito_id", boletoResponse.boleto_credito_id);
                                    consultarCreditoBoletoResponse = new ConsultarCreditoBoleto(this.configuracao).Consultar(filtro);
                                    if (consultarCreditoBoletoResponse.Count > 0)
                                        idTransacao = consultarCreditoBoletoResponse.FirstOrDefault().IDTransacao;
                                }
                                // Unlike the first overload, the payment date is passed through
                                // ToString(), and DataRegistro is filled from
                                // boleto_data_registro.
                                lstConsultaBoletoResponse.Add(new ConsultarBoletoResponse
                                {
                                    Ocorrencia = EnumHelper.RetornaEnum<TipoDeOcorrencia>(boletoResponse.boleto_status_id),
                                    Cliente = boletoResponse.cliente_nome_unificado,
                                    NossoNumero = boletoResponse.boleto_nosso_numero,
                                    Valor = ConversorHelper.Decimal_SeparadorPonto(boletoResponse.boleto_valor.ToString()),
                                    ValorRecebido = ConversorHelper.Decimal_SeparadorPonto(boletoResponse.boleto_valor_pago),
                                    Juro = ConversorHelper.Decimal_SeparadorPonto(boletoResponse.boleto_juros),
                                    Multa = ConversorHelper.Decimal_SeparadorPonto(boletoResponse.boleto_multa),
                                    Desconto = ConversorHelper.Decimal_SeparadorPonto(boletoResponse.boleto_desconto),
                                    DataVencimento = ConversorHelper.Date(boletoResponse.boleto_vencimento),
                                    DataPagamento = ConversorHelper.Date(boletoResponse.boleto_data_pagamento.ToString()),
                                    DataRegistro = ConversorHelper.Date(boletoResponse.boleto_data_registro.ToString()),
                                    Tarifa = ConversorHelper.Decimal_SeparadorPonto(boletoResponse.boleto_taxas),
                                    DataTarifa = ConversorHelper.Date(boletoResponse.boleto_data_pagamento.ToString()),
                                    IDTransacao = idTransacao,
                                    DiasRetencao = boletoResponse.boleto_retencao
                                });
                            }
                        }
                    }

                    // loginSucesso is set only after every status has returned, so a token failure
                    // on any status renews the token and repeats all of them.
                    loginSucesso = true;
                    return lstConsultaBoletoResponse;
                }
                catch (Exception ex)
                {
                    try
                    {
                        Model.Error error = new Model.Error();
                        try
                        {
                            error = JsonHelper.DeserializeObject<Model.Error>(ex.Message);
                        }
                        catch (Exception)
                        {
                            throw new Exception(ex.Message);
                        }

                        // Same token test as the first overload. A failing second pass (count 2)
                        // is rethrown even when its message names a token.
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
                        throw new Exception(ex2.Message);
                    }
                }
            } while (!loginSucesso && count <= 1);
            return lstConsultaBoletoResponse;
        }
    }
}
