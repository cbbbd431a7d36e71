/*
 * Sends a template-based WhatsApp message. Enviar builds a TextTemplateMessageRequest from
 * ParametrosEnvioMensagem, taking the template name from the Whatsapp settings and using the fixed
 * language pt_BR. Each entry of ComponentesTemplate becomes a text parameter of a single BODY
 * component. After SendTextMessageTemplate returns, the method marks the message as sent and
 * stores the id of the first returned message. Any exception's message is handed to
 * TrataErro.GerarException.
 */
using Jalritor.Integracoes.Mensagens.Entidades;
using System;
using WhatsappBusiness.CloudApi.Messages.Requests;
using System.Collections.Generic;
using WhatsappBusiness.CloudApi.Response;
using System.Linq;
using WhatsappBusiness.CloudApi.Configurations;
using Evvavex.Util;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;

namespace Jalritor.Integracoes.Mensagens.Whatsapp.Funcionalidades
{
    public class EnviarMensagem : WhatsAppSevice
    {
        #region[Construtor]
        public EnviarMensagem(ParametrosWhatsapp parametros) : base(parametros)
        {}
        #endregion[Construtor]

        #region[Métodos]
        public void Enviar(ParametrosEnvioMensagem envioMensagem)
        {
            try
            {
                // The security protocol is a process-wide setting; the last assignment leaves TLS
                // 1.2 in effect for this request and any later ones in the process.
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3;
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

                var message = new TextTemplateMessageRequest();
                message.To = envioMensagem.TelefoneDestinatario;
                message.Template = new TextMessageTemplate();
                message.Template.Name = envioMensagem.Whatsapp.NomeTemplate;
                message.Template.Language = new TextMessageLanguage();
                message.Template.Language.Code = "pt_BR";                                  
                message.Template.Components = new List<TextMessageComponent>();

                TextMessageComponent templateComponents = new TextMessageComponent();
                List<TextMessageParameter> parameters = new List<TextMessageParameter>();

                //Monta componentes do corpo da mensagem
                if (envioMensagem.Whatsapp.ComponentesTemplate.Any())
                {
                    // When ComponentesTemplate is empty no BODY component is added, and the
                    // template goes out with an empty component list; otherwise these fresh
                    // objects replace the ones created above.
                    templateComponents = new TextMessageComponent();
                    parameters = new List<TextMessageParameter>();

                    //Monta corpo da mensagem
                    foreach (var corpo in envioMensagem.Whatsapp.ComponentesTemplate)
                    {
                        // Parameters keep the list order, so the nth entry fills the nth body
                        // placeholder; each value first passes through RemoveCaracteresEspeciais.
                        parameters.Add(new TextMessageParameter()
                        {
                            Type = "text",
                            Text = corpo.RemoveCaracteresEspeciais()
                        });
                    }

                    templateComponents.Type = "BODY";
                    templateComponents.Parameters = parameters;
                    message.Template.Components.Add(templateComponents);
                }

                var response = SendTextMessageTemplate(message);
                // Both fields are set only when the send returns without an exception; on failure
                // they keep their earlier values.
                envioMensagem.MensagemEnviadaComSucesso = true;
                // FirstOrDefault with the null-conditional stores null when the reply lists no
                // messages.
                envioMensagem.Whatsapp.IdTemplateMensagemMeta = response.Messages.FirstOrDefault()?.Id;
            }
            catch (Exception er)
            {
                TrataErro.GerarException(er.Message);
            }           
        }
        #endregion[Métodos]
    }
}
