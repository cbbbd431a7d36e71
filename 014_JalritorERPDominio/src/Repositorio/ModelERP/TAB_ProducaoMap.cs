/*
 * Maps TAB_Producao to its table for Entity Framework, keyed by Cod, with a money quantity column
 * and an optional link to lot rows.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProducaoMap : EntityTypeConfiguration<TAB_Producao>
    {
        public TAB_ProducaoMap()
        {
            ToTable("TAB_Producao");
            HasKey(s => s.Cod);
            // Precision 19,4 is the fixed shape of SQL Server money, so the quantity keeps four
            // decimals.
            Property(e => e.QuantidadeProdutoPronto).HasPrecision(19, 4).HasColumnType("money");


            // CodProducao on a lot may be null, and with cascade off the database does not delete
            // lots along with their production.
            HasMany(e => e.TAB_ProducaoLote)
                        .WithOptional(e => e.TAB_Producao)
                        .HasForeignKey(e => e.CodProducao)
                        .WillCascadeOnDelete(false);
                        
        }
    }
}
