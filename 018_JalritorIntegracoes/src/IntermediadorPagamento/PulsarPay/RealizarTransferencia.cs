/*
 * Sends transfers out of a PulsarPay wallet through the API at configuracao.BaseURL.
 * TransferirOutraTitularidade builds the destination from the client's bank details and posts it
 * to transferencia/favorecido. TransferirMesmaTitularidade posts only a registered account id to
 * transferencia/responsavel. Both validate first, serialize a Model payload and post it with a
 * bearer token read from the shared configuracao, then on success copy the returned external id
 * and receipt link onto the Transferencia passed in. A token error on the first attempt triggers
 * one renewal through Login and a single retry, and every other failure becomes an Exception whose
 * message is the API error text with its JSON punctuation stripped.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System;

namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay
{
    internal class RealizarTransferencia
    {
        /// <summary>
        /// Shared with Login during token renewal; its TokenAPI is read again on every attempt, so
        /// a renewal made in the catch affects the retry.
        /// </summary>
        private Entidades.Configuracao configuracao;
        internal RealizarTransferencia(Entidades.Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }
        /// <summary>
        /// Validates the client's bank data, builds a TransferenciaOutraTitularidade and posts it,
        /// filling transferencia.IDIntermediadorPagamento and LinkReciboIntermediadorPagamento on
        /// success. transferencia.Cliente must be set, and its DadosBancarios is dereferenced
        /// directly.
        /// </summary>
        internal void TransferirOutraTitularidade(Entidades.Transferencia transferencia)
        {
            try
            {
                string documento = string.Empty;
                string dv_agencia = string.Empty;
                
                // Checks run in a fixed order and stop at the first failure, so each call reports
                // only one missing field.
                if (string.IsNullOrEmpty(transferencia.Cliente.DadosBancarios.NumeroBanco))
                    throw new Exception("Banco não informado nos dados bancários do cliente");
                if (string.IsNullOrEmpty(Evvavex.Util.TextoHelper.SomenteNumeros(transferencia.Cliente.DadosBancarios.Agencia)))
                    throw new Exception("Agência não informada nos dados bancários do cliente");
                if (string.IsNullOrEmpty(Evvavex.Util.TextoHelper.SomenteNumeros(transferencia.Cliente.DadosBancarios.Conta)))
                    throw new Exception("Conta não informada nos dados bancários do cliente");
                // "X" is replaced with "0" before the SomenteNumeros check, so an uppercase X
                // check digit counts as present; Replace is case-sensitive, so a lowercase x is
                // not mapped. The payload step repeats the same mapping.
                if (string.IsNullOrEmpty(Evvavex.Util.TextoHelper.SomenteNumeros(transferencia.Cliente.DadosBancarios.DigitoVerificadorConta.Replace("X", "0"))))
                    throw new Exception("Dígito da Conta não informado nos dados bancários do cliente");
                // Only an exact zero is rejected; any other amount goes on to the formatter.
                if (transferencia.Valor == 0)
                    throw new Exception("Valor da transferência não informado");
                if (transferencia.IDCarteira == 0)
                    throw new Exception("ID da Carteira PulsarPay não informado no cadastro do banco");
                if (string.IsNullOrEmpty(transferencia.Cliente.Nome))
                    throw new Exception("Nome do cliente não informado");

                // A Fisica client sends its CPF and any other TipoPessoa sends its CNPJ; neither
                // is checked here, so an empty document reaches the API.
                if (transferencia.Cliente.TipoPessoa == TipoDePessoa.Fisica)
                    documento = transferencia.Cliente.CPF;
                else
                    documento = transferencia.Cliente.CNPJ;

                dv_agencia = Evvavex.Util.TextoHelper.SomenteNumeros(transferencia.Cliente.DadosBancarios.DigitoVerificadorAgencia);

                // The agency check digit is optional: when SomenteNumeros yields nothing, "0" is
                // sent instead.
                if (string.IsNullOrEmpty(dv_agencia))
                    dv_agencia = "0";

                TransferenciaOutraTitularidade transferenciaPP = new TransferenciaOutraTitularidade();
                transferenciaPP.documento = documento;
                transferenciaPP.compensacao = transferencia.Cliente.DadosBancarios.NumeroBanco;
                transferenciaPP.agencia = Evvavex.Util.TextoHelper.SomenteNumeros(transferencia.Cliente.DadosBancarios.Agencia);
                transferenciaPP.dv_agencia = dv_agencia;
                transferenciaPP.conta_bancaria = Evvavex.Util.TextoHelper.SomenteNumeros(transferencia.Cliente.DadosBancarios.Conta);
                transferenciaPP.dv_conta_bancaria = Evvavex.Util.TextoHelper.SomenteNumeros(transferencia.Cliente.DadosBancarios.DigitoVerificadorConta.Replace("X","0"));
                // Always sent as 1 by this method.
                transferenciaPP.tp_conta_id = 1;
                // The amount goes out as a string from FormatHelper, called with 2 decimal places
                // and '.' as the separator argument.
                transferenciaPP.valor = Evvavex.Util.FormatHelper.ValorDecimalToString(transferencia.Valor, 2, '.');
                transferenciaPP.carteira_id = transferencia.IDCarteira;
                transferenciaPP.nome_conta = transferencia.Cliente.Nome;

                ParameterHeader requestHeader = new ParameterHeader();
                // Relative path on configuracao.BaseURL; the third argument is passed empty.
                Comunicacao comunicacao = new Comunicacao(configuracao.BaseURL, "transferencia/favorecido", "");
                // Serialized once before the loop, so the retry resends an identical body.
                string transferenciaPPJson = JsonHelper.SerializeObject(transferenciaPP);
                bool sucessoTransferir = false;
                // Counts attempts. With the loop condition tentativas <= 1 there are at most two
                // passes, and the second happens only after a token renewal.
                int tentativas = 0;
                do
                {
                    tentativas++;
                    try
                    {
                        // Set inside the loop so the retry sends whatever configuracao.TokenAPI
                        // holds after SolicitarTokenAcesso has run; the same requestHeader object
                        // is reused.
                        requestHeader.Name = "Authorization";
                        requestHeader.Value = "Bearer " + configuracao.TokenAPI;
                        comunicacao = comunicacao.asParameterHeader(requestHeader);
                        // The result is used directly as the response JSON string, while failures
                        // arrive as exceptions whose Message the catch below treats as the API's
                        // JSON error body.
                        string responseJson = comunicacao.PostJsonAsync(transferenciaPPJson, null);

                        var transferenciaResponse = JsonHelper.DeserializeObject<TransferenciaResponse>(responseJson);
                        // If data is null, this dereference throws and the catch below reports it
                        // like any other failure.
                        transferencia.IDIntermediadorPagamento = transferenciaResponse.data.transferencia_externa_id;
                        transferencia.LinkReciboIntermediadorPagamento = transferenciaResponse.data.link;
                        sucessoTransferir = true;
                    }
                    catch (Exception ex)
                    {
                        // Anything thrown in this block ends in the catch below: a failed parse, a
                        // null error field, a Login failure or the non-token rethrow. That catch
                        // builds its message from ex.Message, not from error.error.
                        try
                        {
                            bool renovarToken = false;
                            Error error = new Error();
                            try
                            {
                                // If the message is not JSON in the Error shape, the rethrow goes
                                // straight to the cleanup catch.
                                error = JsonHelper.DeserializeObject<Error>(ex.Message);
                            }
                            catch (Exception)
                            {
                                throw new Exception(ex.Message);
                            }

                            // Matching is case-insensitive through ToLower; any of the four token
                            // phrases marks the failure as an expired or missing token.
                            if (error.error.ToLower().Contains("token expirado") || error.error.ToLower().Contains("token não fornecido") || error.error.ToLower().Contains("token_not_provided"))
                                renovarToken = true;

                            if (error.error.ToLower().Contains("token_expired"))
                                renovarToken = true;

                            // Renewal happens only on the first attempt. The loop then repeats
                            // because sucessoTransferir is false and tentativas is 1. A token
                            // error on the second attempt, or any other error, is thrown.
                            if (renovarToken && tentativas <= 1)
                                new Login(configuracao).SolicitarTokenAcesso();
                            else
                                throw new Exception(error.error);
                        }
                        catch (Exception)
                        {
                            // Strips JSON punctuation from the raw message but keeps the quotes:
                            // {"error":"token_expired"} loses {"error": and }, giving Erro:
                            // "token_expired". The original exception is kept as InnerException.
                            string mensagemErro = string.Format("Erro: {0}",
                                ex.Message.Replace("{\"error\":", "").Replace("],", "\n").Replace("[", "").Replace("]", "").Replace("{", "").Replace("}", "").Replace("\"mensagem\":", "").Trim());

                            throw new Exception(mensagemErro, ex);
                        }
                    }
                } while (!sucessoTransferir && tentativas <= 1);
            }
            catch (Exception err)
            {
                // Rewraps every failure, validation errors included, with the same message and the
                // caught exception as InnerException.
                throw new Exception(err.Message, err);
            }
        }
        /// <summary>
        /// Same flow as TransferirOutraTitularidade, but the destination is identified only by
        /// IDContaBancariaDestino, so no client or bank details are read.
        /// </summary>
        internal void TransferirMesmaTitularidade(Entidades.Transferencia transferencia)
        {
            try
            {
                if (transferencia.Valor == 0)
                    throw new Exception("Valor da transferência não informado");
                if (transferencia.IDCarteira == 0)
                    throw new Exception("ID da Carteira PulsarPay não informado no cadastro do banco");
                // A zero in the amount, the wallet id or the destination id stops the call before
                // any request is sent.
                if (transferencia.IDContaBancariaDestino == 0)
                    throw new Exception("ID Conta Bancária PulsarPay não informada");

                TransferenciaMesmaTitularidade transferenciaPP = new TransferenciaMesmaTitularidade();
                transferenciaPP.valor = Evvavex.Util.FormatHelper.ValorDecimalToString(transferencia.Valor, 2, '.');
                transferenciaPP.carteira_id = transferencia.IDCarteira;
                transferenciaPP.conta_bancaria_id = transferencia.IDContaBancariaDestino;

                ParameterHeader requestHeader = new ParameterHeader();
                // Different endpoint from the other method; the header, retry and error handling
                // below are identical to it.
                Comunicacao comunicacao = new Comunicacao(configuracao.BaseURL, "transferencia/responsavel", "");
                string transferenciaPPJson = JsonHelper.SerializeObject(transferenciaPP);
                bool sucessoTransferir = false;
                int tentativas = 0;
                do
                {
                    tentativas++;
                    try
                    {
                        requestHeader.Name = "Authorization";
                        requestHeader.Value = "Bearer " + configuracao.TokenAPI;
                        comunicacao = comunicacao.asParameterHeader(requestHeader);
                        string responseJson = comunicacao.PostJsonAsync(transferenciaPPJson, null);

                        var transferenciaResponse = JsonHelper.DeserializeObject<TransferenciaResponse>(responseJson);
                        transferencia.IDIntermediadorPagamento = transferenciaResponse.data.transferencia_externa_id;
                        transferencia.LinkReciboIntermediadorPagamento = transferenciaResponse.data.link;
                        sucessoTransferir = true;
                    }
                    catch (Exception ex)
                    {
                        try
                        {
                            bool renovarToken = false;
                            // A failure of this parse, a null error field or a non-token error all
                            // end in the catch below, which formats ex.Message.
                            Error error = new Error();
                            try
                            {
                                error = JsonHelper.DeserializeObject<Error>(ex.Message);
                            }
                            catch (Exception)
                            {
                                throw new Exception(ex.Message);
                            }

                            if (error.error.ToLower().Contains("token expirado") || error.error.ToLower().Contains("token não fornecido") || error.error.ToLower().Contains("token_not_provided"))
                                renovarToken = true;

                            if (error.error.ToLower().Contains("token_expired"))
                                renovarToken = true;

                            // One token renewal on the first attempt, then a single retry; a token
                            // error on the second attempt is thrown.
                            if (renovarToken && tentativas <= 1)
                                new Login(configuracao).SolicitarTokenAcesso();
                            else
                                throw new Exception(error.error);
                        }
                        catch (Exception)
                        {
                            // Same cleanup as the other method: {"error":"x"} becomes Erro: "x",
                            // with the original exception kept as InnerException.
                            string mensagemErro = string.Format("Erro: {0}",
                                ex.Message.Replace("{\"error\":", "").Replace("],", "\n").Replace("[", "").Replace("]", "").Replace("{", "").Replace("}", "").Replace("\"mensagem\":", "").Trim());

                            throw new Exception(mensagemErro, ex);
                        }
                    }
                } while (!sucessoTransferir && tentativas <= 1);
            }
            catch (Exception err)
            {
                // Rewraps every failure with the same message and the caught exception as
                // InnerException.
                throw new Exception(err.Message, err);
            }
        }
    }
}
