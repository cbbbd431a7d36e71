/*
 * Cancels a PulsarPay boleto by POSTing its ID to boleto/liquidacaoDireta with a bearer token. It
 * first looks up the boleto's current status through ConsultarBoleto and skips the request for
 * boletos that are reversed, settled or marked for settlement; in that case an empty string is
 * returned. The POST is tried at most twice. A first failure whose error text reports an expired
 * or missing token calls Login for a new token and retries. Any other failure is rethrown with a
 * flattened message.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay
{
    class CancelarBoleto
    {
        private Configuracao configuracao;

        internal CancelarBoleto(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }
        internal string Cancelar(int IDBoleto)
        {
            string response = string.Empty;

            try
            {
                if (IDBoleto == 0)
                    throw new Exception("ID do boleto não informado");

                // RetornaStatusBoleto yields 0 when the query finds nothing, and that id is
                // converted to TipoDeOcorrencia as is.
                var statusBoleto = EnumHelper.RetornaEnum<TipoDeOcorrencia>(RetornaStatusBoleto(IDBoleto));

                if (statusBoleto == TipoDeOcorrencia.Estornado ||
                    statusBoleto == TipoDeOcorrencia.Liquidado ||
                    statusBoleto == TipoDeOcorrencia.MarcadoParaLiquidacao)
                {
                    return string.Empty;
                }

                var cancelarBoleto = new Model.CancelarBoleto();
                cancelarBoleto.boleto_id = IDBoleto;

                var parameterHeader = new ParameterHeader();

                var request = new Comunicacao(configuracao.BaseURL, "boleto/liquidacaoDireta", "");

                // Serialized once, so a retry sends the same body.
                var body = Evvavex.Serialization.Json.JsonHelper.SerializeObject(cancelarBoleto);

                CancelarBoletoResponse responseBoleto = new CancelarBoletoResponse();

                bool success = false;
                int count = 0;
                do
                {
                    count++;
                    try
                    {
                        // Set inside the loop so the second attempt reads configuracao.TokenAPI
                        // after Login has run.
                        parameterHeader.Name = "Authorization";
                        parameterHeader.Value = "Bearer " + configuracao.TokenAPI;

                        request = request.asParameterHeader(parameterHeader);

                        var responseAPI = request.PostJsonAsync(body, null);
                        responseBoleto = Evvavex.Serialization.Json.JsonHelper.DeserializeObject<CancelarBoletoResponse>(responseAPI);
                        success = true;

                        response = responseBoleto.data.mensagem;
                    }
                    catch (Exception ex)
                    {
                        try
                        {
                            Error erro = new Error();
                            try
                            {
                                // The API error arrives as JSON in the exception message. If it
                                // doesn't parse, the raw message is thrown and handled by the
                                // outer catch.
                                erro = JsonHelper.DeserializeObject<Error>(ex.Message);
                            }
                            catch (Exception)
                            {
                                throw new Exception(ex.Message);
                            }
                            // Only the first attempt (count 1) may refresh the token, matching
                            // four phrasings case-insensitively. When no exception is thrown here,
                            // success stays false and the loop runs once more.
                            if (count <= 1 && (erro.error.ToLower().Contains("token expirado") || erro.error.ToLower().Contains("token não fornecido") || erro.error.ToLower().Contains("token_not_provided") || erro.error.ToLower().Contains("token_expired")))
                            {
                                new Login(configuracao).SolicitarTokenAcesso();
                            }
                            else
                            {
                                throw new Exception(erro.error);
                            }
                        }
                        catch (Exception)
                        {
                            // Flattens the original message: "]," becomes a newline and brackets
                            // and braces are dropped. For example, {"error":["a"],"x":["b"]}
                            // becomes Erro: "error":"a" followed by "x":"b" on the next line.
                            var mensagemErro = string.Format("Erro: {0}", ex.Message
                                .Replace("],", "\n")
                                .Replace("[", "")
                                .Replace("]", "")
                                .Replace("{", "")
                                .Replace("}", "")
                                .Trim());

                            throw new Exception(mensagemErro, ex);
                        }
                    }
                }
                while (!success && count <= 1);

                return response;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
        }


        /// <summary>
        /// Queries by filtrar_boleto_id and maps the first result's Ocorrencia to its enum id.
        /// Returns 0 when no boleto comes back.
        /// </summary>
        private int RetornaStatusBoleto(int IDBoleto)
        {
            Dictionary<string, object> filtros = new Dictionary<string, object>();

            filtros.Add("filtrar_boleto_id", IDBoleto);

            var responseBoleto = new ConsultarBoleto(configuracao).Consultar(filtros);

            if (responseBoleto.Count > 0)
            {
                return EnumHelper.RetornaIdDoEnumerado<TipoDeOcorrencia>(responseBoleto[0].Ocorrencia);
            }
            else
            {
                return 0;
            }
        }
    }
}
