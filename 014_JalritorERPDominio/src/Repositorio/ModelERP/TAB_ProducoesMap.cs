/*
 * Maps TAB_Producoes to its table, keyed by Cod, and sets up three optional one-to-many links to
 * components, lots and order items, each through a CodProducoes foreign key on the child.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProducoesMap : EntityTypeConfiguration<TAB_Producoes>
    {
        public TAB_ProducoesMap()
        {
            ToTable("TAB_Producoes");
            HasKey(s => s.Cod);
            // Quantidade is stored as SQL Server money, whose fixed 19,4 shape the precision call
            // repeats.
            Property(e => e.Quantidade).HasPrecision(19, 4).HasColumnType("money");

            // Each of the three links turns cascade delete off, so the database does not remove
            // child rows when a production is deleted.
            HasMany(e => e.TAB_ProducoesComponentes)
                        .WithOptional(e => e.TAB_Producoes)
                        .HasForeignKey(e => e.CodProducoes)
                        .WillCascadeOnDelete(false);  
          
            HasMany(e => e.TAB_ProducoesLote)
                        .WithOptional(e => e.TAB_Producoes)
                        .HasForeignKey(e => e.CodProducoes)
                        .WillCascadeOnDelete(false);    
          
            HasMany(e => e.TAB_ProducoesPedidosItens)
                        .WithOptional(e => e.TAB_Producoes)
                        .HasForeignKey(e => e.CodProducoes)
                        .WillCascadeOnDelete(false);            
        }
    }
}
