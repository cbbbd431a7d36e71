/*
 * Wraps a list of templates received under a JSON data array.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Mensagens.Whatsapp.Entidades
{
    class MV_ConsultarTemplates
    {
        public List<MV_CriarTemplateWhatsapp> data { get; set; }
    }
}
