/*
 * Read model of a project requirement: code, description, free text and a priority from the
 * crm_TAB_ProjetosRequisitos.Prioridades enumeration.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades
{
    public class MV_ProjetosRequisitos
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public crm_TAB_ProjetosRequisitos.Prioridades Prioridade { get; set; }
        public string Texto { get; set; }
    }
}
