/*
 * Identifies a template to delete by its name and id.
 */
namespace Jalritor.Integracoes.Mensagens.Whatsapp.Entidades
{
    public class MV_ExcluirTemplate
    {
        public string Nome { get; set; }
        public string Id { get; set; }
    }
}
