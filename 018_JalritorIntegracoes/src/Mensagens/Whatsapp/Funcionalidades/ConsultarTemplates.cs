/*
 * Fetches the message templates registered for the configured WhatsApp Business account. It calls
 * the inherited GET request and deserializes the raw JSON reply into MV_ConsultarTemplates, then
 * returns that object's data list.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Mensagens.Whatsapp.Funcionalidades
{
    public class ConsultarTemplates : WhatsAppSevice
    {
        #region[Construtor]
        public ConsultarTemplates(ParametrosWhatsapp parametros) : base(parametros)
        {}
        #endregion[Construtor]

        #region[Métodos]
        public List<MV_CriarTemplateWhatsapp> Consultar()
        {
            var response = ConsultarTemplatesWhatsapp();
            return response.DeserializeObject<MV_ConsultarTemplates>().data;
        }
        #endregion[Métodos]
    }
}
