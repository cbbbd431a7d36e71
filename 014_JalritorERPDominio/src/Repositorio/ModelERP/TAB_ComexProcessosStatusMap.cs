/*
 * Maps status rows for Entity Framework 6 with key Cod. A process may have no status because its
 * CodComexProcessosStatus is optional, and deleting a status never cascades to the processes that
 * use it.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    
    internal class TAB_ComexProcessosStatusMap : EntityTypeConfiguration<TAB_ComexProcessosStatus>
    {
        public TAB_ComexProcessosStatusMap()
        {
			this.ToTable("TAB_ComexProcessosStatus");
			this.HasKey<int>(s => s.Cod);

			// Relationships
			this.HasMany<TAB_ComexProcessos>(e => e.TAB_ComexProcessos)
				.WithOptional(e => e.TAB_ComexProcessosStatus)
				.HasForeignKey(e => e.CodComexProcessosStatus)
				.WillCascadeOnDelete(false);

        }
    }
}
