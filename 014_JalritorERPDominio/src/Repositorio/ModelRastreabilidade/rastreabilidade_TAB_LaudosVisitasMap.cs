/*
 * Maps visit reports to rastreabilidade.TAB_LaudosVisitas and makes each report the required
 * parent of three child sets (images, inspections and technical visits), each linked through its
 * own CodLaudosVisitas column.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade
{
    internal class rastreabilidade_TAB_LaudosVisitasMap : EntityTypeConfiguration<rastreabilidade_TAB_LaudosVisitas>
	{
		public rastreabilidade_TAB_LaudosVisitasMap()
		{
			// Primary Key
            this.ToTable("TAB_LaudosVisitas", "rastreabilidade");
			this.HasKey(s => s.Cod);
            // Precision 15,2 allows 13 integer digits and two decimals, so a value such as
            // 1234.567 keeps only two decimal places.
            this.Property(e => e.Area).HasPrecision(15,2);
            this.Property(e => e.ProducaoEstimada).HasPrecision(15,2);
            // Each child must reference a report. With cascade off, the foreign key rejects
            // deleting a report that still has children instead of removing them, so delete the
            // children first.
            this.HasMany(e => e.rastreabilidade_TAB_LaudosVisitasImagens)
                .WithRequired(e => e.rastreabilidade_TAB_LaudosVisitas)
                .HasForeignKey(e => e.CodLaudosVisitas)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.rastreabilidade_TAB_LaudosVistorias)
                .WithRequired(e => e.rastreabilidade_TAB_LaudosVisitas)
                .HasForeignKey(e => e.CodLaudosVisitas)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.rastreabilidade_TAB_VisitasTecnicas)
                .WithRequired(e => e.rastreabilidade_TAB_LaudosVisitas)
                .HasForeignKey(e => e.CodLaudosVisitas)
                .WillCascadeOnDelete(false);

        }
    }
}
