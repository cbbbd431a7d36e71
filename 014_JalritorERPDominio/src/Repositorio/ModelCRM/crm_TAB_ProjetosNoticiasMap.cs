/*
 * Maps crm_TAB_ProjetosNoticias to crm.TAB_ProjetosNoticias keyed on Cod; the required link to a
 * project is declared in crm_TAB_ProjetosMap.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_ProjetosNoticias
internal class crm_TAB_ProjetosNoticiasMap : EntityTypeConfiguration<crm_TAB_ProjetosNoticias>
{
    public crm_TAB_ProjetosNoticiasMap()
    {
        this.ToTable("TAB_ProjetosNoticias", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);
    }
}

}
