/*
 * EF6 Code First mapping for the category entity: it binds crm_TAB_BibliotecaConteudoCategorias to
 * table TAB_BibliotecaConteudoCategorias in the crm schema, keys it on Cod, and makes it the
 * required principal of two child collections, so every child row must carry a non-null
 * CodBibliotecaConteudoCategorias.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_BibliotecaConteudoCategorias
internal class crm_TAB_BibliotecaConteudoCategoriasMap : EntityTypeConfiguration<crm_TAB_BibliotecaConteudoCategorias>
{
    public crm_TAB_BibliotecaConteudoCategoriasMap()
    {
        this.ToTable("TAB_BibliotecaConteudoCategorias", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);

        // Relationships
        this.HasMany(e => e.crm_TAB_BibliotecaConteudo)
            .WithRequired(e => e.crm_TAB_BibliotecaConteudoCategorias)
            .HasForeignKey(e => e.CodBibliotecaConteudoCategorias)
            .WillCascadeOnDelete(false);

        // Subcategory rows also require a category. With cascade off, a category still referenced
        // by content or subcategory rows cannot be deleted until those rows are removed or
        // repointed.
        this.HasMany(e => e.crm_TAB_BibliotecaConteudoSubCategorias)
            .WithRequired(e => e.crm_TAB_BibliotecaConteudoCategorias)
            .HasForeignKey(e => e.CodBibliotecaConteudoCategorias)
            .WillCascadeOnDelete(false);
    }
}

}
