/*
 * Maps crm_TAB_CategoriasSub to crm.TAB_CategoriasSub keyed on Cod; its required link to a
 * category is declared in crm_TAB_CategoriasMap.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_CategoriasSub
internal class crm_TAB_CategoriasSubMap : EntityTypeConfiguration<crm_TAB_CategoriasSub>
{
    public crm_TAB_CategoriasSubMap()
    {
        this.ToTable("TAB_CategoriasSub", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);
    }
}

}
