/*
 * Entity Framework mapping for TAB_ContratosIndicesReajuste that sets its table and key, bounds
 * the percentage, and links the index to contracts.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ContratosIndicesReajusteMap : EntityTypeConfiguration<TAB_ContratosIndicesReajuste>
    {
        public TAB_ContratosIndicesReajusteMap()
        {
            ToTable("TAB_ContratosIndicesReajuste");
            HasKey(s => s.Cod);
            // Precision 5 with scale 2 allows up to 999.99. For example, a 12.5 percent adjustment
            // is stored as 12.50.
            Property(e => e.PercentualReajuste).HasPrecision(5, 2);

            // A contract may have no adjustment index, so CodContratosIndiceReajuste is nullable.
            // Removing an index does not cascade to its contracts.
            HasMany(e => e.TAB_Contratos).WithOptional(e => e.TAB_ContratosIndicesReajuste)
                .HasForeignKey(e => e.CodContratosIndiceReajuste).WillCascadeOnDelete(false);
        }
    }
}
