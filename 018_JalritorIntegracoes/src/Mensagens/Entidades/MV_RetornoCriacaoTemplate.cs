/*
 * Carries the two identifiers returned when a message template is created.
 */
namespace Jalritor.Integracoes.Mensagens.Entidades
{
    public class MV_RetornoCriacaoTemplate
    {
        public string IDTemplateWhatsapp { get; set; }
        public string IdUploadArquivo { get; set; }
    }
}
