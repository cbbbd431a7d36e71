/*
 * Data for sending one message: the recipient phone, template name, body text and variables, and
 * an optional attachment with its MIME type and id.
 */
namespace Jalritor.Integracoes.Mensagens.Whatsapp.Entidades
{
    public class MV_EnvioMensagem
    {
        public string TelefoneDestinatario { get; set; }
        public string NomeTemplate { get; set; }
        public string CorpoMontado { get; set; }
        public string[] VariaveisCorpo { get; set; }
        public byte[] Arquivo { get; set; }
        public string MIMEType { get; set; }
        public string IdArquivo { get; set; }
    }
}
