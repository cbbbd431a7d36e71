/*
 * Turns error text from the remote credit API into Portuguese messages and exceptions, and maps
 * remote status codes to the local Status enum. TrataErro is the entry point for the operation
 * classes. It parses the error JSON, then either requests a new token through the facade or throws
 * a message built by TrataMensagem. TrataMensagem looks codes up through RetornaTraducaoErro.
 * Callers that may get an unauthorized reply call asAtualizarToken first, because the token
 * request updates that configuration.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Model;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Text;
using System.Text.RegularExpressions;
using Entidades = Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades;

namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex
{
    public class BaixaCreditosRoyaltiesRalsarexHelper
    {
        /// <summary>
        /// The token request writes its AccessTokenAtualizado into this configuration; it stays
        /// null unless asAtualizarToken was called.
        /// </summary>
        private Entidades.Configuracao _configuracao;

        public BaixaCreditosRoyaltiesRalsarexHelper asAtualizarToken(Entidades.Configuracao configuracao)
        {
            _configuracao = configuracao;
            return this;
        }

        /// <summary>
        /// Deserializes the error text as Model.Exception and acts on the first field that applies,
        /// in this order: result errors, an unauthorized message, error, error_description,
        /// message. Each branch except the unauthorized one throws; when no field is set, it
        /// returns without effect.
        /// </summary>
        public void TrataErro(string exception)
        {
            Model.Exception exception_;
            try { exception_ = JsonHelper.DeserializeObject<Model.Exception>(exception); }
            catch (System.Exception e)
            {
                if (string.IsNullOrWhiteSpace(exception))
                    throw new System.Exception(TrataMensagem(mensagemErro: e.Message));

                Regex regex = new Regex("[{}:\\[\\]\\t]");
                throw new System.Exception(TrataMensagem(mensagemErro: regex.Replace(exception, "")));
            }

            // Result-level errors come before every other field, and TrataMensagem joins every
            // message in the list.
            if (exception_?.result?.Count > 0 && !string.IsNullOrWhiteSpace(exception_.result[0]?.errors[0].message))
                throw new RegraDeNegocioException(TrataMensagem(exception_.result[0].errors));

            // An unauthorized message does not throw: a new facade built on the stored
            // configuration requests a token, and the caller retries with AccessTokenAtualizado.
            if (!string.IsNullOrWhiteSpace(exception_.message) && exception_.message.Equals("unauthorized", StringComparison.OrdinalIgnoreCase))
                new BaixaCreditosRoyealtiesRalsarex().asAutenticacao(_configuracao).SolicitarTokenAcesso();
            else if (!string.IsNullOrWhiteSpace(exception_?.error)) throw new RegraDeNegocioException(TrataMensagem(mensagemErro: exception_.error));
            else if (!string.IsNullOrWhiteSpace(exception_?.error_description)) throw new RegraDeNegocioException(TrataMensagem(mensagemErro: exception_.error_description));
            else if (!string.IsNullOrWhiteSpace(exception_?.message)) throw new RegraDeNegocioException(TrataMensagem(mensagemErro: exception_.message));
        }

        /// <summary>
        /// Translates either a list of errors or a single message by exact, case-sensitive key
        /// match. Unknown list entries are reduced to readable words; an unknown single message
        /// comes back unchanged, and null comes back as null.
        /// </summary>
        public string TrataMensagem(List<Errors> erros = null, string mensagemErro = null)
        {
            var dicionario = new Dictionary<string, string>();
            dicionario.Add("Unauthorized", "Token inválido.");
            dicionario.Add("invalid_grant", "Usuário ou senha inválidos.");
            dicionario.Add("invalid_client", "Basic Token inválido.");
            dicionario.Add("pod.b2b.error.contract.not.found", "Contrato inválido.");
            dicionario.Add("pod.b2b.error.matrix.not.found", "Empresa matriz não encontrada.");
            dicionario.Add("pod.b2b.error.failed.retrieving.affiliate.info", "Empresa não permitida para a matriz informada.");
            dicionario.Add("pod.b2b.error.affiliate.cannot.consume.from.other.affiliate", "Empresa não permitida para a matriz informada.");
            dicionario.Add("pod.b2b.error.affiliate.not.enable", "Empresa não habilitada para baixar créditos.");
            dicionario.Add("pod.b2b.error.affiliate.not.found", "Empresa não encontrada.");
            dicionario.Add("cec.registration.balance.error", "Sem saldo disponível para efetuar o consumo");
            dicionario.Add("pod.b2b.credit.consumption.not.found.with.this.criteria", "Baixa não encontrada para este ID/Data ou já cancelada.");
            dicionario.Add("pod.b2b.error.matrix.cannot.consume.from.this.affiliate", "Matriz não pode consumir desta empresa.");
            dicionario.Add("pod.b2b.error.failed.retrieving.grower.info", "CPF/CNPJ do cliente não encontrado.");
            dicionario.Add("pod.b2b.error.user.doesnt.have.a.contractType.valid", "Erro, o usuário não possui um contrato válido relacionado com a matriz ou parceiro fornecido para gerar o consumo.");

            if (erros != null)
            {
                var errors = erros;
                var traducaoErro = string.Empty;
                // Starts at 80 characters with a hard ceiling of 500. An Append that would pass
                // the ceiling throws ArgumentOutOfRangeException, and the catch below turns that
                // into a truncated result.
                var stringBuilder = new StringBuilder((errors == null ? 0 : 80), 500);

                try
                {
                    for (int i = 0; i < errors.Count; i++)
                    {
                        Errors erro = errors[i];
                        // Unknown codes fall back to the raw text with the prefix removed and dots
                        // turned to spaces, so pod.b2b.error.limit.reached becomes " limit
                        // reached". Every entry ends with </br>, so the normal result keeps a
                        // trailing separator.
                        traducaoErro = RetornaTraducaoErro(dicionario, erro.message) ?? erro.message.Replace("pod.b2b.error", "").Replace(".", " ");
                        stringBuilder.Append(traducaoErro + "</br>");
                    }
                }
                catch (ArgumentOutOfRangeException)
                {
                    string stringConstruida = stringBuilder.ToString();
                    return stringConstruida.Substring(0, stringConstruida.LastIndexOf("</br>"));
                }

                return stringBuilder.ToString();
            }
            else
            {
                return RetornaTraducaoErro(dicionario, mensagemErro) ?? mensagemErro;
            }
        }

        /// <summary>
        /// Scans the table for an exact key and returns null when nothing matches; callers use ??
        /// on that null to fall back.
        /// </summary>
        public string RetornaTraducaoErro(Dictionary<string, string> dicionario, string mensagemErro)
        {
            foreach (var item in dicionario)
            {
                if (item.Key == mensagemErro)
                    return item.Value;
            }

            return null;
        }

        /// <summary>
        /// Case-sensitive mapping, so callers upper-case the code first. Any other code,
        /// VALIDATION_ERROR included, becomes NaoRegistrado.
        /// </summary>
        public Status RetornaStatusBaixa(string statusBaixa)
        {
            switch (statusBaixa)
            {
                case "PROCESSING":
                    return Status.ProcessandoRegistro;
                case "REGISTERED":
                    return Status.ConfirmadoRegistro;
                case "PROCESSING_CANCEL":
                    return Status.ProcessandoCancelamento;
                case "CANCELLED":
                    return Status.Cancelado;
                case "REJECTED":
                    return Status.Rejeitado;
                default:
                    return Status.NaoRegistrado;
            }
        }
    }
}
