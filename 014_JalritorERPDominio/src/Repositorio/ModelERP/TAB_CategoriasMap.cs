/*
 * Maps categories to TAB_Categorias with key Cod. Each state seed-integration row must reference
 * one category through the non-nullable CodCategoria, and the database gets no cascading delete
 * for that link.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
    internal class TAB_CategoriasMap : EntityTypeConfiguration<TAB_Categorias>
    {
        public TAB_CategoriasMap()
        {
            this.ToTable("TAB_Categorias");
            // Primary Key
            this.HasKey(s => s.Cod);
            // Relationships
            this.HasMany(t => t.TAB_CategoriaSementesIntegracoesEstaduais)
                .WithRequired(t => t.TAB_Categorias)
                .HasForeignKey(t => t.CodCategoria)
                .WillCascadeOnDelete(false);
        }
    }
}
