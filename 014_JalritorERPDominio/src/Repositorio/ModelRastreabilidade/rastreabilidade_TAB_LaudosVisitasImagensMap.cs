/*
 * Configures how Entity Framework maps visit image records to the
 * rastreabilidade.TAB_LaudosVisitasImagens table, keyed by Cod.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade
{
    internal class rastreabilidade_TAB_LaudosVisitasImagensMap : EntityTypeConfiguration<rastreabilidade_TAB_LaudosVisitasImagens>
    {
        public rastreabilidade_TAB_LaudosVisitasImagensMap()
        {
			// Primary Key
            this.ToTable("TAB_LaudosVisitasImagens", "rastreabilidade");
			this.HasKey(s => s.Cod);
            // Precision 9,6 keeps six decimal places and three integer digits, so a coordinate
            // such as -179.123456 fits.
            this.Property(x => x.Latitude).HasPrecision(9, 6);
            this.Property(x => x.Longitude).HasPrecision(9, 6);
        }
    }
}
