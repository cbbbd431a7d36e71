/*
 * Sends a free-text WhatsApp reply. Enviar wraps ConteudoMensagem in a TextMessageRequest
 * addressed to TelefoneDestinatario and sends it with SendTextMessage. It marks the message as
 * sent once that call returns, and the response itself is not read. Exceptions go to
 * TrataErro.GerarException, leaving MensagemEnviadaComSucesso unchanged.
 */
using Jalritor.Integracoes.Mensagens.Entidades;
using System;
using WhatsappBusiness.CloudApi.Messages.Requests;
using WhatsappBusiness.CloudApi.Response;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;

namespace Jalritor.Integracoes.Mensagens.Whatsapp.Funcionalidades
{
    public class RespostaPadrao : WhatsAppSevice
    {
        #region[Construtor]
        public RespostaPadrao(ParametrosWhatsapp parametros) :base(parametros)
        {}
        #endregion[Construtor]

        #region[Métodos]
        public void Enviar(ParametrosEnvioMensagem envioMensagem)
        {
            try
            {
                // Process-wide setting; the last assignment leaves TLS 1.2 in effect before the
                // send.
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3;
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

                var message = new TextMessageRequest();
                message.To = envioMensagem.TelefoneDestinatario;
                message.Text = new WhatsAppText();
                message.Text.Body = envioMensagem.ConteudoMensagem;

                var response = SendTextMessage(message);
                envioMensagem.MensagemEnviadaComSucesso = true;
            }
            catch (Exception er)
            {
                TrataErro.GerarException(er.Message);
            }    
        }
        #endregion[Métodos]
    }
}
