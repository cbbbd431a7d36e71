/*
 * Turns API error text into a message: each method tries to read the text as a JSON error object
 * and returns the text unchanged when that fails.
 */
using System;
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Bancos.Sicredi.APICobranca.Model;

namespace Jalritor.Integracoes.Bancos.Sicredi.APICobranca
{
	public class ErrosHelper
	{
		#region Métodos
		/// <summary>
		/// Joins error_description and error with " - ", so "Token expirado" and "invalid_token"
		/// give "Token expirado - invalid_token". An empty description leaves just error.
		/// </summary>
		public static string AjustaMensagemErro(string json)
		{
			ErroResponse erro;
			String mensagem = string.Empty;
			try
			{
				erro = JsonHelper.DeserializeObject<ErroResponse>(json);
				mensagem = erro.error_description;
				if (!String.IsNullOrEmpty(mensagem))
					mensagem += " - ";
				mensagem += erro.error;
			}
			catch
			{
				mensagem = json;
			}
			return mensagem;
		}

        /// <summary>
        /// Returns only the message field; Boleto uses this for all its errors.
        /// </summary>
        public static string AjustaMensagemErroBoleto(string json)
        {
            ErroResponseBoleto erro;
            String mensagem = string.Empty;
            try
            {
                erro = JsonHelper.DeserializeObject<ErroResponseBoleto>(json);
                mensagem = erro.message;
            }
            catch
            {
                mensagem = json;
            }
            return mensagem;
        }
        #endregion
    }
}
