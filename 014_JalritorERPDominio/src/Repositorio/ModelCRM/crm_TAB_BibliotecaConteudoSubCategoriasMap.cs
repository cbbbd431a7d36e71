/*
 * Maps subcategories to crm.TAB_BibliotecaConteudoSubCategorias, keyed on Cod. Content links to a
 * subcategory only optionally: CodBibliotecaConteudoSubCategorias may be null, while the same
 * content still needs a category through crm_TAB_BibliotecaConteudoCategoriasMap.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_BibliotecaConteudoSubCategorias
internal class crm_TAB_BibliotecaConteudoSubCategoriasMap : EntityTypeConfiguration<crm_TAB_BibliotecaConteudoSubCategorias>
{
    public crm_TAB_BibliotecaConteudoSubCategoriasMap()
    {
        // With cascade off, deleting a subcategory never removes content that references it.
        this.ToTable("TAB_BibliotecaConteudoSubCategorias", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);

        // Relationships
        this.HasMany(e => e.crm_TAB_BibliotecaConteudo)
            .WithOptional(e => e.crm_TAB_BibliotecaConteudoSubCategorias)
            .HasForeignKey(e => e.CodBibliotecaConteudoSubCategorias)
            .WillCascadeOnDelete(false);
    }
}

}
