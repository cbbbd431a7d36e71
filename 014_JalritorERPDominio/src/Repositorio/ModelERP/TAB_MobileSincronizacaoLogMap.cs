/*
 * Entity Framework mapping for the mobile sync log, keyed on Cod, with its three timing columns
 * set to decimal(8,4).
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_MobileSincronizacaoLogMap : EntityTypeConfiguration<TAB_MobileSincronizacaoLog>
    {
        public TAB_MobileSincronizacaoLogMap()
        {

            //Nome da tabela
            this.ToTable("TAB_MobileSincronizacaoLog");

            //Chave primária.
            this.HasKey(s => s.Cod);

            // Precision 8, scale 4 holds up to 9999.9999; larger values do not fit the column.
            this.Property(x => x.TempoApi)
                .HasPrecision(8, 4);

            this.Property(x => x.TempoGravar)
                .HasPrecision(8, 4);

            this.Property(x => x.TempoTotal)
                .HasPrecision(8, 4);
        }
    }
}
