/*
 * Maps inspection records to rastreabilidade.TAB_LaudosVistorias, keyed by Cod. Their links to
 * visit reports and contamination factors are configured from the parent maps.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade
{
    internal class rastreabilidade_TAB_LaudosVistoriasMap : EntityTypeConfiguration<rastreabilidade_TAB_LaudosVistorias>
	{
		public rastreabilidade_TAB_LaudosVistoriasMap()
		{
			// Primary Key
            this.ToTable("TAB_LaudosVistorias", "rastreabilidade");
			this.HasKey(s => s.Cod);
            // Precision 5,2 caps these three columns at 999.99, so a value of 1000 or more does
            // not fit.
            this.Property(e => e.AprovadoHA).HasPrecision(5, 2);
            this.Property(e => e.CondenadoHA).HasPrecision(5, 2);
            this.Property(e => e.RevistoriaHA).HasPrecision(5, 2);
        }
    }
}
