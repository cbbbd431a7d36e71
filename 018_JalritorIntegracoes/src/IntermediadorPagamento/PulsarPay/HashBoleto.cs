/*
 * Asks PulsarPay's "limite" endpoint for a boleto hash, sending the number of boletos wanted, and
 * returns the hash_boleto field of the reply. Emission needs this hash, so it is fetched before
 * EmitirBoletos runs. Authorization and retry work as in emission: a token error on the first
 * attempt makes Login refresh the token, and the request is sent once more. Any other failure is
 * thrown with a cleaned-up message.
 */
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model;
using Jalritor.Util.API.Entidades;
using Evvavex.Serialization.Json;
using Evvavex.Serialization.Xml;
using Jalritor.Util;
using System;
using Jalritor.Util.API;
using System.Collections.Generic;
using Jalritor.Util.UI.Mensagens;
using Evvavex.Util;

namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay
{
    internal class HashBoleto
    {
        private Configuracao configuracao;

        public HashBoleto(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        internal String ObterHashBoleto(int quantidadeBoletos)
        {
            ParameterHeader PH = new ParameterHeader();

            Comunicacao com = new Comunicacao(configuracao.BaseURL, "limite", "");
            String hash = String.Empty;

            bool sucesso = false;
            int tentativas = 0;

            do
            {
                tentativas++;
                try
                {
                    PH.Name = "Authorization";
                    PH.Value = "Bearer " + configuracao.TokenAPI;
                    // PH is refilled from configuracao.TokenAPI before each attempt, so the second
                    // request carries the refreshed token.
                    com = com.asParameterHeader(PH);

                    var param = new Dictionary<string, object>();
                    // "quantidade" is the number of boletos the hash is requested for; GerarBoleto
                    // passes 1.
                    param.Add("quantidade", quantidadeBoletos);
                    string Msg = com.GetAsync(param);

                    Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model.HashBoleto MsgHash = JsonHelper.DeserializeObject<Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model.HashBoleto>(Msg);

                    sucesso = true;
                    hash = MsgHash.hash_boleto;


                }
                catch (Exception ex)
                {
                    try
                    {
                        Error json = new Error();
                        try
                        {
                            // If the message is not the API's error JSON, the rethrow lands in the
                            // formatting catch below.
                            json = JsonHelper.DeserializeObject<Error>(ex.Message);
                        }
                        catch (Exception)
                        {
                            throw new Exception(ex.Message);
                        }


                        // Only the first attempt may refresh the token; the same error on the
                        // second attempt is thrown.
                        if (tentativas <= 1 && (json.error.ToLower().Contains("token expirado") || json.error.ToLower().Contains("token não fornecido") || json.error.ToLower().Contains("token_not_provided") || json.error.ToLower().Contains("token_expired")))
                            new Login(configuracao).SolicitarTokenAcesso();
                        else
                            throw new Exception(json.error);
                    }
                    catch (Exception)
                    {
                        // Unlike emission, this keeps the "error" key. For example {"error":"x"}
                        // becomes Erro: "error":"x".
                        string erro = $"Erro: {ex.Message.Replace("],", "\n").Replace("[", "").Replace("]", "").Replace("{", "").Replace("}", "").Trim()}";

                        throw new Exception(erro, ex);
                    }
                }
            }
            while (!sucesso && tentativas <= 1);

            // This is reached only after a successful attempt, because every failure path above
            // throws.
            return hash;

        }
    }
}
