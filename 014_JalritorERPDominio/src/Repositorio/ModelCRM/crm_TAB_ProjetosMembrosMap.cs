/*
 * Maps crm_TAB_ProjetosMembros to crm.TAB_ProjetosMembros; its required CodProjetos link comes
 * from crm_TAB_ProjetosMap.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_ProjetosMembros
internal class crm_TAB_ProjetosMembrosMap : EntityTypeConfiguration<crm_TAB_ProjetosMembros>
{
    public crm_TAB_ProjetosMembrosMap()
    {
        this.ToTable("TAB_ProjetosMembros", "crm");

        // Cod is the only key column.
        this.HasKey(s => s.Cod);
    }
}

}
