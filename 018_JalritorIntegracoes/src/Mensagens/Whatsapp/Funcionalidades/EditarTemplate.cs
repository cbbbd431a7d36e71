/*
 * Updates an existing WhatsApp template. Editar builds an MV_EditarTemplate from the same input
 * type used for creation and serializes it with Newtonsoft's JsonConvert. It posts the result to
 * the template's own id through EditarTemplateWhatsapp and returns the id found in the reply.
 * Unlike creation, the payload carries only the category and the components, so name and language
 * are not sent. The component rules match creation: an optional HEADER built from the upload
 * handle, then a BODY with one example row.
 */
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;
using Newtonsoft.Json;
using Evvavex.Serialization.Json;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Mensagens.Whatsapp.Funcionalidades
{
    public class EditarTemplate : WhatsAppSevice
    {
        #region[Construtor]
        public EditarTemplate(ParametrosWhatsapp parametros) : base(parametros)
        {}
        #endregion[Construtor]

        #region[Métodos]
        public MV_RetornoCriacaoTemplate Editar(MV_CriarEditarTemplate parametros)
        {
            // parametros.Id selects the template to change; it becomes the request path under the
            // base address.
            var response = EditarTemplateWhatsapp(JsonConvert.SerializeObject(MontaJsonEditarTemplate(parametros)), parametros.Id).DeserializeObject<dynamic>();

            return new MV_RetornoCriacaoTemplate
            {
                IDTemplateWhatsapp = response["id"]
            };
        }

        private MV_EditarTemplate MontaJsonEditarTemplate(MV_CriarEditarTemplate parametros)
        {
            MV_EditarTemplate templateMensagem = new MV_EditarTemplate()
            {
                category = parametros.Categoria
            };

            // The header, when present, must be added before the body, since the list is sent in
            // order.
            templateMensagem.components = new List<object>();

            //Cabeçalho
            if (!string.IsNullOrWhiteSpace(parametros.IdUploadArquivo))
            {
                ComponenteCabecalho cabecalho = new ComponenteCabecalho()
                {
                    type = "HEADER",
                    format = parametros.Format,
                    example = new ExampleCabecalho()
                    {
                        header_handle = new List<string>()
                    }
                };

                cabecalho.example.header_handle.Add(parametros.IdUploadArquivo);
                templateMensagem.components.Add(cabecalho);
            }

            //Corpo
            ComponenteCorpo corpo = new ComponenteCorpo()
            {
                type = "BODY",
                example = new ExampleCorpo()
                {
                    body_text = new List<string[]>()
                },
                text = parametros.Corpo
            };

            corpo.example.body_text.Add(parametros.Componentes);
            templateMensagem.components.Add(corpo);

            return templateMensagem;
        }
        #endregion[Métodos]
    }
}
