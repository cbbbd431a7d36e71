/*
 * Maps crm_TAB_Categorias to crm.TAB_Categorias, keyed on Cod, and owns the
 * category-to-subcategory link: each TAB_CategoriasSub row must hold a CodCategorias, and deleting
 * a referenced category is not cascaded.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_Categorias
internal class crm_TAB_CategoriasMap : EntityTypeConfiguration<crm_TAB_Categorias>
{
    public crm_TAB_CategoriasMap()
    {
        this.ToTable("TAB_Categorias", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);

        // Relationships
        // TAB_CategoriasSub
        this.HasMany(e => e.TAB_CategoriasSub)
            .WithRequired(e => e.TAB_Categorias)
            .HasForeignKey(e => e.CodCategorias)
            .WillCascadeOnDelete(false);
    }
}

}
