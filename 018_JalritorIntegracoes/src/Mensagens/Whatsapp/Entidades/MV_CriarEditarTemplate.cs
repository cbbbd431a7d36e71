/*
 * Input for creating or editing a template: its name, category, body text and body component
 * values, and header file fields such as bytes, media type, format and upload id.
 */
namespace Jalritor.Integracoes.Mensagens.Whatsapp.Entidades
{
    public class MV_CriarEditarTemplate
    {
        public string MediaType { get; set; }
        public string NomeArquivoExistente { get; set; }
        public string Format { get; set; }
        public string IdUploadArquivo { get; set; }
        public string Nome { get; set; }
        public string Categoria { get; set; }
        public string Corpo { get; set; }
        public string Id { get; set; }
        public string[] Componentes { get; set; }
        public byte[] Arquivo { get; set; }
    }
}
