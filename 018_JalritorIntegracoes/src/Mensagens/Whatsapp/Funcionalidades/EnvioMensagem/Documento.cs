/*
 * Sends a WhatsApp template message whose header carries a document. Enviar builds a pt_BR
 * DocumentTemplateMessageRequest for the recipient and template. It adds a BODY component with the
 * template text values when there are any, and a HEADER document component when a file id is set.
 * It then sends the request through the inherited SendDocumentAttachmentTemplateMessage, marks the
 * input as sent and stores the returned message id back on it; on an exception, its message goes
 * to TrataErro.GerarException.
 */
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;
using System.Linq;
using WhatsappBusiness.CloudApi.Messages.Requests;

namespace Jalritor.Integracoes.Mensagens.Whatsapp.Funcionalidades.EnvioMensagem
{
    public class Documento : WhatsAppSevice
    {
        public Documento(ParametrosWhatsapp parametros) : base(parametros)
        {
        }

        /// <summary>
        /// Metodo responsavel por criar a mensagem com documento e enviar para o whatsapp
        /// </summary>
        /// <param name="envioMensagem">Objeto de envios validado pelo saga (SETE_ENVIOS_MENSAGENS_DETALHES)</param>
        public void Enviar(ParametrosEnvioMensagem envioMensagem)
        {
            try
            {
                // Sets TLS 1.2 on the process-wide ServicePointManager before the outgoing
                // request, so the setting also applies to later connections made through it.
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

                var requisicao = new DocumentTemplateMessageRequest();
                requisicao.To = envioMensagem.TelefoneDestinatario;
                requisicao.Template = new DocumentMessageTemplate();
                requisicao.Template.Name = envioMensagem.Whatsapp.NomeTemplate;
                requisicao.Template.Language = new DocumentMessageLanguage();
                requisicao.Template.Language.Code = "pt_BR";
                requisicao.Template.Components = new System.Collections.Generic.List<DocumentMessageComponent>();
                var componente = new DocumentMessageComponent();
                var parametrosComponente = new System.Collections.Generic.List<DocumentMessageParameter>();
                WhatsappBusiness.CloudApi.Response.WhatsAppResponse resultado;

                // Each value becomes one text parameter, in list order, after passing through
                // TextoHelper.RemoveCaracteresEspeciais; for example, two values give a BODY with
                // two text parameters, and an empty list adds no BODY at all.
                if (envioMensagem.Whatsapp.ComponentesTemplate.Any())
                {
                    componente = new DocumentMessageComponent();
                    parametrosComponente = new System.Collections.Generic.List<DocumentMessageParameter>();

                    foreach (var item in envioMensagem.Whatsapp.ComponentesTemplate)
                    {
                        parametrosComponente.Add(new DocumentMessageParameter()
                        {
                            Type = "text",
                            Text = Evvavex.Util.TextoHelper.RemoveCaracteresEspeciais(item)
                        });
                    }

                    componente.Type = "BODY";
                    componente.Parameters = parametrosComponente;

                    requisicao.Template.Components.Add(componente);
                }
                // IdArquivo goes in as the document Link and NomeArquivo as its Filename, and a
                // blank id sends the template without a HEADER; the BODY, if any, comes before it
                // in the component list.
                if (!string.IsNullOrWhiteSpace(envioMensagem.Whatsapp.IdArquivo))
                {
                    componente = new DocumentMessageComponent();
                    parametrosComponente = new System.Collections.Generic.List<DocumentMessageParameter>();

                    parametrosComponente.Add(new DocumentMessageParameter()
                    {
                        Document = new Document()
                        {
                            Link = envioMensagem.Whatsapp.IdArquivo,
                            Filename = envioMensagem.Whatsapp.NomeArquivo

                        },
                        Type = "document"
                    });

                    componente.Type = "HEADER";
                    componente.Parameters = parametrosComponente;

                    requisicao.Template.Components.Add(componente);
                }

                resultado = SendDocumentAttachmentTemplateMessage(requisicao);

                // Reached only when the send returned without throwing; IdTemplateMensagemMeta
                // gets the first returned message id, or null when Messages is empty.
                envioMensagem.MensagemEnviadaComSucesso = true;
                envioMensagem.Whatsapp.IdTemplateMensagemMeta = resultado.Messages.FirstOrDefault()?.Id;
            }
            catch (System.Exception ex)
            {
                // Only the exception's message is passed on, so the original exception and its
                // stack trace are not kept.
                Jalritor.Integracoes.Mensagens.Whatsapp.Funcionalidades.TrataErro.GerarException(ex.Message);
            }
        }
    }
}
