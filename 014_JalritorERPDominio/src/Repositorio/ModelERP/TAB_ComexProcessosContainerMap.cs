/*
 * Tells Entity Framework 6 how container rows are stored: table, key Cod, and Peso as
 * decimal(15,4), which allows up to 11 integer and 4 fractional digits. Two child row types must
 * each reference a container, and deleting a container never cascades to them, so those children
 * must be removed or moved first.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    
    internal class TAB_ComexProcessosContainerMap : EntityTypeConfiguration<TAB_ComexProcessosContainer>
    {
        public TAB_ComexProcessosContainerMap()
        {
			this.ToTable("TAB_ComexProcessosContainer");
			this.HasKey<int>(s => s.Cod);

			// Properties
			this.Property(e => e.Peso).HasPrecision(15, 4);

			// Relationships
			this.HasMany<TAB_ComexProcessosArmazenagemContainer>(e => e.TAB_ComexProcessosArmazenagemContainer)
				.WithRequired(e => e.TAB_ComexProcessosContainer)
				.HasForeignKey(e => e.CodContainer)
				.WillCascadeOnDelete(false);

			// Relationships
			this.HasMany<TAB_ComexProcessosProdutosContainer>(e => e.TAB_ComexProcessosProdutosContainer)
				.WithRequired(e => e.TAB_ComexProcessosContainer)
				.HasForeignKey(e => e.CodComexProcessosContainer)
				.WillCascadeOnDelete(false);

        }
    }
}
