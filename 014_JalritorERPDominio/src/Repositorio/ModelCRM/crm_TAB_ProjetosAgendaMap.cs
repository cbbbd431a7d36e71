/*
 * Maps crm_TAB_ProjetosAgenda to crm.TAB_ProjetosAgenda keyed on Cod; its required project link
 * through CodProjetos is declared in crm_TAB_ProjetosMap.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_ProjetosAgenda
internal class crm_TAB_ProjetosAgendaMap : EntityTypeConfiguration<crm_TAB_ProjetosAgenda>
{
    public crm_TAB_ProjetosAgendaMap()
    {
        this.ToTable("TAB_ProjetosAgenda", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);
    }
}

}
