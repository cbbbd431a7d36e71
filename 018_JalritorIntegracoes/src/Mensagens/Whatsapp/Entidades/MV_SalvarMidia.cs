/*
 * File bytes and media type for a media upload.
 */
namespace Jalritor.Integracoes.Mensagens.Whatsapp.Entidades
{
    public class MV_SalvarMidia
    {
        public string MediaType { get; set; }
        public byte[] Arquivo { get; set; }
    }
}
