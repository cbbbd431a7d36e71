/*
 * Maps TAB_ProducoesSementes to its table keyed by Cod, fixes column shapes for status, harvest,
 * cost and quantity, and adds optional links to items and inputs.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProducoesSementesMap : EntityTypeConfiguration<TAB_ProducoesSementes>
    {
        public TAB_ProducoesSementesMap()
        {
            ToTable("TAB_ProducoesSementes");
            HasKey(s => s.Cod);
            Property(e => e.Situacao).HasMaxLength(1);
            // Safra is stored as SMALLINT, so values must fit in -32768 to 32767.
            Property(e => e.Safra).HasColumnType("SMALLINT");
            // Total cost keeps 2 decimals in 15 digits, up to 9999999999999.99.
            Property(s => s.ValorCustoTotal).HasPrecision(15, 2);
            Property(e => e.Quantidade).HasPrecision(12, 3);

            // Both child links are optional and do not cascade, so the database does not remove
            // items or inputs along with their parent.
            HasMany(e => e.TAB_ProducoesSementesItens)
                        .WithOptional(e => e.TAB_ProducoesSementes)
                        .HasForeignKey(e => e.CodProducoesSementes)
                        .WillCascadeOnDelete(false);  
          
            HasMany(e => e.TAB_ProducoesSementesInsumos)
                        .WithOptional(e => e.TAB_ProducoesSementes)
                        .HasForeignKey(e => e.CodProducoesSementes)
                        .WillCascadeOnDelete(false);            
        }
    }
}
