/*
 * Maps Comex storage entries to TAB_ComexProcessosArmazenagem with key Cod and sets the money
 * precision. Each container row must reference one storage entry through CodArmazenagem, with no
 * cascading delete.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    internal class TAB_ComexProcessosArmazenagemMap : EntityTypeConfiguration<TAB_ComexProcessosArmazenagem>
    {
        public TAB_ComexProcessosArmazenagemMap()
        {
            this.ToTable("TAB_ComexProcessosArmazenagem");
            // Primary Key
            this.HasKey(s => s.Cod);
            // Properties
            this.Property(t => t.ValorFixo)
                .HasPrecision(13, 2);
            // ValorFixo and Acrescimo both use (13, 2), allowing up to 99,999,999,999.99.
            this.Property(t => t.Acrescimo)
                .HasPrecision(13, 2);
            // Relationships
            this.HasMany(t => t.TAB_ComexProcessosArmazenagemContainer)
                .WithRequired(t => t.TAB_ComexProcessosArmazenagem)
                .HasForeignKey(t => t.CodArmazenagem)
                .WillCascadeOnDelete(false);
        }
    }
}
