using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;
using Jalritor.Util;

namespace Jalritor.Integracoes.Mensagens.Entidades
{
    /// <summary>
    /// One message to send through a provider (SMS or WhatsApp): the recipient and text, the
    /// WhatsApp template or document when the provider is WhatsApp, the ERP records the contact
    /// belongs to, and the outcome the sending fills in (sent, history recorded, error).
    /// </summary>
    public class ParametrosEnvioMensagem
    {
        public TipoProvedor TipoProvedor { get; set; }
        public string TelefoneDestinatario { get; set; }
        public string ConteudoMensagem { get; set; }
        public ConfiguracoesWhatsapp Whatsapp { get; set; }

        public OrigemContato? OrigemContato { get; set; }
        public int? CodClientes { get; set; }
        public int? CodTelefones { get; set; }
        public int? CodFuncionarios { get; set; }
        public int? CodUsuarios { get; set; }
        public int? CodProvedoresContatos { get; set; }

        public bool MensagemEnviadaComSucesso { get; set; }
        public bool GravouHistoricoMensagem { get; set; }
        public bool ErroValidacao { get; set; }
        public string Erro { get; set; }
    }
}
