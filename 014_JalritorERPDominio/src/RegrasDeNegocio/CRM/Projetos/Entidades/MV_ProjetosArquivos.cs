/*
 * Read model of a file attached to a project, with its description, the stored file reference and
 * the icon shown for it.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades
{
    public class MV_ProjetosArquivos
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string Arquivo { get; set; }
        public string Icone { get; set; }
    }
}
