/*
 * Sends one SMS through the KingSMS HTTP API. It checks the credentials and the message, builds
 * the parameter dictionary, sends a GET to /api.php under the configured base URL and maps the
 * JSON reply to a result string. An empty string means success. A non-success status returns an
 * error text instead of throwing, while validation and transport failures throw.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.MensagemInstantanea.Entidades;
using Jalritor.Integracoes.MensagemInstantanea.KingSMS.Model;
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Util.API;
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.MensagemInstantanea.KingSMS.Metodos
{
    internal class EnviarSMS
    {
        #region Objetos e Variáveis
        private Configuracao _configuracao;
        #endregion
        internal EnviarSMS(Configuracao configuracao)
        {
            _configuracao = configuracao;
        }
        internal string Enviar(ParametrosEnvioMensagem mensagem)
        {
            try
            {
                // Validation runs before any request, so a missing login, token, phone or text
                // stops the call without network traffic.
                ValidarDados(mensagem);

                SendSmsResponses data = GetSendSms(MontaDicionarioParametrosEnviarSms(mensagem));

                return TratarRetorno(data);
            }
            catch (Exception Ex)
            {
                // The new exception keeps the original as its inner exception and its text as the
                // message.
                throw new Exception(Ex.Message, Ex);
            }
        }
        private void ValidarDados(ParametrosEnvioMensagem mensagem)
        {
            if (String.IsNullOrWhiteSpace(_configuracao.Usuario))
                throw new Exception("Usuário não informado.");

            if (String.IsNullOrWhiteSpace(_configuracao.Token))
                throw new Exception("Token não informado.");

            if (String.IsNullOrWhiteSpace(mensagem.TelefoneDestinatario))
                throw new Exception("Número de telefone não informado.");

            if (String.IsNullOrWhiteSpace(mensagem.ConteudoMensagem))
                throw new Exception("Conteúdo da mensagem não informado.");
        }
        private Dictionary<string, dynamic> MontaDicionarioParametrosEnviarSms(ParametrosEnvioMensagem mensagem)
        {
            Dictionary<string, dynamic> parametrosSendSms = new Dictionary<string, dynamic>();

            parametrosSendSms.Add("acao", "sendsms");
            parametrosSendSms.Add("login", _configuracao.Usuario);
            parametrosSendSms.Add("token", _configuracao.Token);
            parametrosSendSms.Add("numero", TextoHelper.SomenteNumeros(mensagem.TelefoneDestinatario));
            // The text is cut with TextoHelper.Substring(0, 160) before accents are removed, so
            // the 160 limit counts the original characters.
            parametrosSendSms.Add("msg", TextoHelper.RemoveAcentos(TextoHelper.Substring(mensagem.ConteudoMensagem, 0, 160)));

            return parametrosSendSms;
        }
        private string TratarRetorno(SendSmsResponses sendSmsResponses)
        {
            // Status is compared to "success" without regard to case, and a null status throws
            // here. Any other value returns the error text with cause appended.
            if (sendSmsResponses.status.Equals("success", StringComparison.OrdinalIgnoreCase))
                return String.Empty;
            else
                return "Ocorreu um erro no envio do SMS. Erro: " + sendSmsResponses.cause;
        }

        private SendSmsResponses GetSendSms(Dictionary<string, dynamic> parametrosHeaders)
        {
            Comunicacao comunicacao = new Comunicacao(_configuracao.BaseURL, "/api.php", "");

            // GetAsync returns the reply body as a string, which is then parsed into
            // SendSmsResponses.
            string responseText = comunicacao.GetAsync(parametrosHeaders);

            return JsonHelper.DeserializeObject<SendSmsResponses>(responseText);
        }
    }
}
