using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommerces.Excecao;
using Jalritor.Integracoes.ECommerces.MercadoLivre.Model;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;

namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Metodos
{
    /// <summary>
    /// Turns the marketplace's error answers into the exceptions the integration expects, and
    /// names an order's payments.
    /// </summary>
    internal static class MercadoLivreHelper
    {
        /// <summary>
        /// An error body carries a message, an error code, the HTTP status and a list of causes. A
        /// refused or expired token (status 401, codes unauthorized or invalid_token) is raised as
        /// TokenException so the caller can renew it. Any other error is raised as a business
        /// error with the message and its causes, or returned when geraException is false. Text
        /// that is not such a body is used as it came.
        /// </summary>
        internal static string TratarErro(string exception, bool geraException = true)
        {
            string mensagem = exception ?? string.Empty;
            Error erro = null;

            try
            {
                erro = JsonHelper.DeserializeObject<Error>(mensagem);
            }
            catch
            {
                erro = null;
            }

            if (erro != null && (erro.message != null || erro.error != null))
            {
                if (erro.status == 401 || string.Equals(erro.error, "unauthorized", StringComparison.OrdinalIgnoreCase) || string.Equals(erro.error, "invalid_token", StringComparison.OrdinalIgnoreCase))
                    throw new TokenException("O seu token de acesso expirou! " + erro.message);

                mensagem = erro.message ?? erro.error;
                if (erro.cause != null && erro.cause.Count > 0)
                    mensagem += Environment.NewLine + string.Join(Environment.NewLine, erro.cause.Where(c => !string.IsNullOrWhiteSpace(c.message)).Select(c => c.message));
            }

            mensagem = mensagem.Trim();

            if (geraException) throw new RegraDeNegocioException(mensagem);
            return mensagem;
        }

        /// <summary>
        /// The body of the server's answer replaces the exception's message when there is one.
        /// </summary>
        internal static string TratarErro(WebException webException, bool geraException = true)
        {
            string exception = webException.Message;

            if (webException.Response != null)
            {
                using (var reader = new StreamReader(webException.Response.GetResponseStream()))
                {
                    string corpo = reader.ReadToEnd();
                    if (!string.IsNullOrWhiteSpace(corpo))
                        exception = corpo;
                }
            }

            return TratarErro(exception, geraException);
        }

        /// <summary>
        /// The payment methods of the order's payments, without repeats, joined with " - ".
        /// </summary>
        internal static string RetornaFormaDePagamento(List<Payment> payments)
        {
            if (payments == null) return string.Empty;
            return string.Join(" - ", payments.Select(p => p.payment_type).Where(p => !string.IsNullOrWhiteSpace(p)).Distinct());
        }

        /// <summary>
        /// The card brands (payment method ids) of the order's card payments, joined with " - ".
        /// </summary>
        internal static string RetornaBandeiraCartao(List<Payment> payments)
        {
            if (payments == null) return string.Empty;
            return string.Join(" - ", payments.Where(p => p.payment_type != null && p.payment_type.EndsWith("card", StringComparison.OrdinalIgnoreCase))
                .Select(p => p.payment_method_id).Where(p => !string.IsNullOrWhiteSpace(p)).Distinct());
        }
    }
}
