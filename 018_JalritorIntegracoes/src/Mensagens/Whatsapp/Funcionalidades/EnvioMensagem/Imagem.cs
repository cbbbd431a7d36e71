/*
 * Sends a WhatsApp template message whose header carries an image. Enviar follows
 * Documento.Enviar, but it adds the HEADER image component before the BODY text component, sets no
 * file name, and sends through the inherited SendImageAttachmentTemplateMessage. The success flag
 * and the returned message id are written back onto the input.
 */
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;
using System.Linq;
using WhatsappBusiness.CloudApi.Messages.Requests;

namespace Jalritor.Integracoes.Mensagens.Whatsapp.Funcionalidades.EnvioMensagem
{
    public class Imagem : WhatsAppSevice
    {
        public Imagem(ParametrosWhatsapp parametros) : base(parametros)
        {
        }

        /// <summary>
        /// Metodo responsavel por criar a mensagem com imagem e enviar para o whatsapp
        /// </summary>
        /// <param name="envioMensagem">Objeto de envios validado pelo saga (SETE_ENVIOS_MENSAGENS_DETALHES)</param>
        public void Enviar(ParametrosEnvioMensagem envioMensagem)
        {
            try
            {
                // Process-wide TLS 1.2 setting, applied before the outgoing request.
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

                var requisicao = new ImageTemplateMessageRequest();
                requisicao.To = envioMensagem.TelefoneDestinatario;
                requisicao.Template = new ImageMessageTemplate();
                requisicao.Template.Name = envioMensagem.Whatsapp.NomeTemplate;
                requisicao.Template.Language = new ImageMessageLanguage();
                requisicao.Template.Language.Code = "pt_BR";
                requisicao.Template.Components = new System.Collections.Generic.List<ImageMessageComponent>();
                var componente = new ImageMessageComponent();
                var parametrosComponente = new System.Collections.Generic.List<ImageMessageParameter>();

                // IdArquivo is used as the image Link; with a blank id no HEADER is added, so the
                // list may hold only a BODY or nothing at all.
                if (!string.IsNullOrWhiteSpace(envioMensagem.Whatsapp.IdArquivo))
                {
                    componente = new ImageMessageComponent();
                    parametrosComponente = new System.Collections.Generic.List<ImageMessageParameter>();

                    parametrosComponente.Add(new ImageMessageParameter()
                    {
                        Image = new Image()
                        {
                            Link = envioMensagem.Whatsapp.IdArquivo
                        },
                        Type = "image"
                    });

                    componente.Type = "HEADER";
                    componente.Parameters = parametrosComponente;

                    requisicao.Template.Components.Add(componente);
                }
                WhatsappBusiness.CloudApi.Response.WhatsAppResponse resultado;

                // Each template value, cleaned by TextoHelper.RemoveCaracteresEspeciais, becomes
                // one text parameter in order; with an id and the values ["A", "B"], the
                // components are HEADER(image) and then BODY(A, B).
                if (envioMensagem.Whatsapp.ComponentesTemplate.Any())
                {
                    componente = new ImageMessageComponent();
                    parametrosComponente = new System.Collections.Generic.List<ImageMessageParameter>();

                    foreach (var item in envioMensagem.Whatsapp.ComponentesTemplate)
                    {
                        parametrosComponente.Add(new ImageMessageParameter()
                        {
                            Type = "text",
                            Text = Evvavex.Util.TextoHelper.RemoveCaracteresEspeciais(item)
                        });
                    }

                    componente.Type = "BODY";
                    componente.Parameters = parametrosComponente;

                    requisicao.Template.Components.Add(componente);
                }

                resultado = SendImageAttachmentTemplateMessage(requisicao);

                // Set only after the send returns; the stored id is the first returned message id,
                // or null if there is none.
                envioMensagem.MensagemEnviadaComSucesso = true;
                envioMensagem.Whatsapp.IdTemplateMensagemMeta = resultado.Messages.FirstOrDefault()?.Id;
            }
            catch (System.Exception ex)
            {
                // Only the message text reaches TrataErro.GerarException; if that call returns
                // normally, Enviar ends quietly and MensagemEnviadaComSucesso keeps its previous
                // value.
                Jalritor.Integracoes.Mensagens.Whatsapp.Funcionalidades.TrataErro.GerarException(ex.Message);
            }
        }
    }
}
