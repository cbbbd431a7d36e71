/*
 * Sends one boleto to the PulsarPay API's boleto/gerar endpoint and writes the returned
 * identifiers back onto the same Boleto object. Emitir checks the required inputs and maps them
 * into a Boletos request. It serializes that request once and posts it with a bearer token read
 * from the shared Configuracao. If the API's error JSON reports a missing or expired token on the
 * first attempt, Login refreshes configuracao.TokenAPI and the post is repeated once. Any other
 * failure is rethrown with a cleaned-up message.
 */
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model;
using Jalritor.Util.API.Entidades;
using System;
using Jalritor.Util.API;
using Evvavex.Serialization.Json;
using Evvavex.Serialization.Xml;
using Jalritor.Util;
using System.Linq;
using Newtonsoft.Json.Linq;
using Jalritor.Util.UI.Mensagens;
using Evvavex.Util;

namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay
{
    internal class EmitirBoletos
    {
        private Configuracao configuracao;

        internal EmitirBoletos(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        internal void Emitir(Jalritor.Integracoes.IntermediadorPagamento.Entidades.Boleto boleto)
        {
            try
            {
                // 01/01/1900 counts as "not filled", the same as DateTime.MinValue. The string
                // reads as 1 January 1900 whether the culture puts the day or the month first.
                if (boleto.DataVencimento == DateTime.MinValue || boleto.DataVencimento == Convert.ToDateTime("01/01/1900")) throw new Exception("Data de vencimento do boleto não informada");
                if (boleto.Valor == 0) throw new Exception("Valor do boleto não informado");
                // A hash is required, so HashBoleto.ObterHashBoleto must run first, as
                // PulsarPay.GerarBoleto does.
                if (string.IsNullOrEmpty(boleto.Hash)) throw new Exception("Hash do boleto não informado");
                if (boleto.Cliente == null) throw new Exception("Cliente do boleto não informado");

                Boletos MsgEntrada = new Boletos();
                MsgEntrada.boleto.desconto = FormatHelper.ValorDecimalToString(boleto.Abatimento, 2, '.');
                MsgEntrada.boleto.juros = FormatHelper.ValorDecimalToString(boleto.Juros, 2, '.');
                MsgEntrada.boleto.vencimento = boleto.DataVencimento.ToString("yyyy-MM-dd");
                MsgEntrada.boleto.multa = FormatHelper.ValorDecimalToString(boleto.Multa, 2, '.');
                // The client must already exist on PulsarPay, because its CodigoClientePulsarPay
                // is sent as cliente_id.
                MsgEntrada.boleto.cliente_id = boleto.Cliente.CodigoClientePulsarPay.ToString();
                MsgEntrada.boleto.descricao = boleto.Mensagem;
                MsgEntrada.boleto.valor_total = FormatHelper.ValorDecimalToString(boleto.Valor, 2, '.');
                MsgEntrada.credito.carteira_id = boleto.IDCarteira.ToString();
                // Each boleto is sent as a carne with a single installment.
                MsgEntrada.carne.parcelas = "1";
                MsgEntrada.hash_boleto = boleto.Hash;
                // desconto_todas_parcelas is set to "0" only when there is an abatimento;
                // otherwise it keeps the model's default.
                if (boleto.Abatimento > 0) MsgEntrada.desconto_todas_parcelas = "0";

                ParameterHeader PH = new ParameterHeader();

                Comunicacao com = new Comunicacao(configuracao.BaseURL, "boleto/gerar", "");
                String MsgEntradaJSON = JsonHelper.SerializeObject(MsgEntrada);

                bool sucesso = false;
                // There are at most two attempts: after the second attempt tentativas is 2, and
                // the loop condition ends the loop.
                int tentativas = 0;

                do
                {
                    tentativas++;
                    try
                    {
                        // The header is rebuilt from configuracao.TokenAPI on every attempt, so
                        // the retry uses the token that Login stored during the first attempt.
                        PH.Name = "Authorization";
                        PH.Value = "Bearer " + configuracao.TokenAPI;
                        com = com.asParameterHeader(PH);
                        string MsgRetorno = com.PostJsonAsync(MsgEntradaJSON, null);
                        JObject MsgRetornoBoleto = JObject.Parse(MsgRetorno);

                        // Every field is read from the token reached by following Last four times
                        // from the root. A reply of another shape raises an exception here, which
                        // is handled like an API error.
                        boleto.NossoNumeroPulsarPay = (string)MsgRetornoBoleto.Last.Last.Last.Last["nosso_numero"];
                        boleto.IDPulsarPay = (string)MsgRetornoBoleto.Last.Last.Last.Last["boleto_id"];
                        // The p and i parts of hash_boleto are joined with a pipe; for example p
                        // "ab" and i "7" give "ab|7".
                        boleto.HashPIPulsarPay = $"{(string)MsgRetornoBoleto.Last.Last.Last.Last["hash_boleto"]["p"]}|{(string)MsgRetornoBoleto.Last.Last.Last.Last["hash_boleto"]["i"]}";
                        boleto.LinkBoletoPulsarPay = (string)MsgRetornoBoleto.Last.Last.Last.Last["link_boleto"];
                        boleto.LinhaDigitavelPulsarPay = (string)MsgRetornoBoleto.Last.Last.Last.Last["linha_digitavel"];
                        boleto.CodigoBarras = (string)MsgRetornoBoleto.Last.Last.Last.Last["codigo_barras"];

                        sucesso = true;
                    }
                    catch (Exception ex)
                    {
                        try
                        {
                            Error json = new Error();
                            try
                            {
                                // The exception message is expected to carry the API's error JSON.
                                // If it does not parse, the rethrow goes to the catch below, which
                                // formats the raw message.
                                json = JsonHelper.DeserializeObject<Error>(ex.Message);
                            }
                            catch (Exception)
                            {
                                throw new Exception(ex.Message);
                            }

                            // The check is case-insensitive. A token error on the first attempt
                            // only refreshes the token, and the loop then posts again. Any other
                            // error, or a token error on the second attempt, goes to the
                            // formatting catch.
                            if (tentativas <= 1 && (json.error.ToLower().Contains("token expirado") || json.error.ToLower().Contains("token não fornecido") || json.error.ToLower().Contains("token_not_provided") || json.error.ToLower().Contains("token_expired")))
                                new Login(configuracao).SolicitarTokenAcesso();
                            else
                                throw new Exception(json.error);
                        }
                        catch (Exception)
                        {
                            // This formats ex, the request's own exception, not json.error. It
                            // removes the "error" and "mensagem" keys and the brackets, and turns
                            // "]," into line breaks. For example {"error":"x"} becomes Erro: "x",
                            // with the quotes kept.
                            string erro = $"Erro: {ex.Message.Replace("{\"error\":", "").Replace("],", "\n").Replace("[", "").Replace("]", "").Replace("{", "").Replace("}", "").Replace("\"mensagem\":", "").Trim()}";

                            throw new Exception(erro, ex);
                        }
                    }
                }
                while (!sucesso && tentativas <= 1);
            }
            catch (Exception ex)
            {
                // The exception is rewrapped with the same message, and the original is kept as
                // the inner exception.
                throw new Exception(ex.Message, ex);
            }
        }
    }
}
