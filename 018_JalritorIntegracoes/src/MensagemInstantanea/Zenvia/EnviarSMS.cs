/*
 * Sends one SMS through the Zenvia send-sms endpoint. It checks the phone and text, truncates the
 * text to 160 characters unless long SMS is enabled, adds the 55 country prefix and strips
 * accents. It posts JSON with an Accept header and Basic authentication, then maps the reply's
 * status code. An empty string means success and any other string is an error description;
 * failures are rethrown as exceptions carrying the same message.
 */
using System;
using Jalritor.Util;
using Evvavex.Util;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Integracoes.MensagemInstantanea.Entidades;
using Jalritor.Integracoes.MensagemInstantanea.Zenvia.Model;

namespace Jalritor.Integracoes.MensagemInstantanea.Zenvia
{
    class EnviarSMS
    {
        private Configuracao configuracao;

        internal EnviarSMS(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        internal String Enviar(Mensagem mensagem)
        {
            try
            {
                // Missing or empty phone or text throws before any request is built; the outer
                // catch rewraps it.
                if (string.IsNullOrEmpty(mensagem.Telefone)) throw new Exception("Número de telefone não informado");
                if (string.IsNullOrEmpty(mensagem.Texto)) throw new Exception("Conteúdo da mensagem não informado");                

                // Truncation writes back into the caller's Mensagem, so the caller's Texto is
                // changed too.
                if (!configuracao.EnviarSMSLongo) mensagem.Texto = TextoHelper.Substring(mensagem.Texto, 0, 160);

                sendSmsRequests rootRequest = new sendSmsRequests();
                // 55 is Brazil's calling code and is placed before whatever
                // ConversorHelper.SomenteNumeros returns for the phone.
                rootRequest.sendSmsRequest.to = String.Format("55{0}", ConversorHelper.SomenteNumeros(mensagem.Telefone));
                rootRequest.sendSmsRequest.msg = TextoHelper.RetirarAcentos(mensagem.Texto);

                ParameterHeader acceptParameter = new ParameterHeader();

                var request = new Comunicacao(configuracao.BaseURL, "/send-sms", "");
                String json = SerializacaoHelper.JsonSerialize(rootRequest);
                // The Basic credentials are "Usuario:Senha" encoded to Base64 from ASCII bytes.
                String auth = ConversorHelper.Base64(string.Format("{0}:{1}", configuracao.Usuario, configuracao.Senha), System.Text.Encoding.ASCII);

                // ServicePointManager is process-wide, so this switches every later connection in
                // the process to TLS 1.2 only.
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

                acceptParameter.Name = "Accept";
                acceptParameter.Value = "application/json";
                // asParameterHeader returns the request, so the result is assigned back before the
                // Basic header is added.
                request = request.asParameterHeader(acceptParameter);

                String response = request.asAuthenticationHeaderBasic(auth).PostJsonAsync(json);
                sendSmsResponses root = SerializacaoHelper.JsonDeserialize<sendSmsResponses>(response);
                int responseCode = ConversorHelper.Int(root.sendSmsResponse.statusCode);

                // Codes 0 to 3 count as success. For example, statusCode "2" returns an empty
                // string, while "10" returns the formatted error with detailCode and
                // detailDescription.
                if (responseCode >= 0 && responseCode <= 3) return string.Empty;

                return String.Format("Ocorreu um erro no envio do SMS. Erro {0}-{1}", root.sendSmsResponse.detailCode, root.sendSmsResponse.detailDescription);
            }
            catch (Exception ex)
            {
                // Any failure, including the validation throws above, leaves as a new Exception
                // with the same message and the original as its inner exception.
                throw new Exception(ex.Message, ex);
            }
        }
    }
}
