/*
 * Builds and submits a new WhatsApp message template. Criar maps the caller's
 * MV_CriarEditarTemplate into the MV_CriarTemplateWhatsapp payload shape, serializes it and posts
 * it through the inherited CriarTemplateWhatsapp. It then reads the new template's id from the
 * JSON reply. The payload always carries a BODY component and puts a HEADER component before it
 * only when an upload handle is supplied.
 */
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;
using Newtonsoft.Json;
using Evvavex.Serialization.Json;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Mensagens.Whatsapp.Funcionalidades
{
    public class CriarTemplate : WhatsAppSevice
    {
        #region[Construtor]
        public CriarTemplate(ParametrosWhatsapp parametros) : base(parametros)
        {}
        #endregion[Construtor]

        #region[Métodos]
        public MV_RetornoCriacaoTemplate Criar(MV_CriarEditarTemplate parametros)
        {
            // The reply is parsed as dynamic and indexed by "id", so its shape is checked only at
            // run time.
            var response = CriarTemplateWhatsapp(MontaJsonCriarTemplate(parametros).SerializeObject()).DeserializeObject<dynamic>();
            
            return new MV_RetornoCriacaoTemplate
            {
                IDTemplateWhatsapp = response["id"]
            };
        }

        private MV_CriarTemplateWhatsapp MontaJsonCriarTemplate(MV_CriarEditarTemplate parametros)
        {
            MV_CriarTemplateWhatsapp templateMensagem = new MV_CriarTemplateWhatsapp()
            {
                category = parametros.Categoria,
                language = "pt_BR",
                name = parametros.Nome
            };

            // Components are sent in list order: the header, when present, is added before the
            // body.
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

                // The upload handle is the header's only example entry, which lets the API show
                // the media a HEADER of this format will carry.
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

            // The whole Componentes array becomes the single example row for the body text, so its
            // values are sent together as one sample.
            corpo.example.body_text.Add(parametros.Componentes);
            templateMensagem.components.Add(corpo);

            return templateMensagem;
        }
        #endregion[Métodos]
    }
}
