/*
 * Holds per-message WhatsApp sending settings: the template name, its body values, attachment
 * bytes and metadata, and a returned message id.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Mensagens.Whatsapp.Entidades
{
    public class ConfiguracoesWhatsapp
    {
        /// <summary>
        /// Only MIMEType gets a value here; the other reference fields, ComponentesTemplate
        /// included, stay null until assigned.
        /// </summary>
        public ConfiguracoesWhatsapp()
        {
            this.MIMEType = "application/pdf";
        }

        public int? CodConfiguradorProvedores { get; set; }
        public int? CodTemplatesMensagens { get; set; }
        public string CaminhoArquivo { get; set; }
        public string NomeTemplate { get; set; }
        public List<string> ComponentesTemplate { get; set; }
        public bool EnviarDocumento { get; set; }
        public string MIMEType { get; set; }
        public byte[] Arquivo { get; set; }
        public string IdArquivo { get; set; }
        public string IdTemplateMensagemMeta { get; set; } = string.Empty;
        public bool MensagemRecebida { get; set; } = false;
        public string NomeArquivo { get; set; }
    }
}
