/*
 * Maps the status entity to crm.TAB_BibliotecaConteudoStatus, keyed on Cod, and makes it the
 * required principal of two collections. Both erp_TAB_UsuariosBibliotecaConteudoStatusCRM rows and
 * crm_TAB_BibliotecaConteudo rows point back through a non-null CodBibliotecaConteudoStatus.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
// TAB_BibliotecaConteudoStatus
internal class crm_TAB_BibliotecaConteudoStatusMap : EntityTypeConfiguration<crm_TAB_BibliotecaConteudoStatus>
{
    public crm_TAB_BibliotecaConteudoStatusMap()
    {
        this.ToTable("TAB_BibliotecaConteudoStatus", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);

        // Relationships
        this.HasMany(e => e.erp_TAB_UsuariosBibliotecaConteudoStatusCRM)
            .WithRequired(e => e.crm_TAB_BibliotecaConteudoStatus)
            .HasForeignKey(e => e.CodBibliotecaConteudoStatus)
            .WillCascadeOnDelete(false);

        // Content must have a status, yet deletes do not cascade, so a status still in use blocks
        // its own deletion.
        this.HasMany(e => e.crm_TAB_BibliotecaConteudo)
            .WithRequired(e => e.crm_TAB_BibliotecaConteudoStatus)
            .HasForeignKey(e => e.CodBibliotecaConteudoStatus)
            .WillCascadeOnDelete(false);
    }
}

}
