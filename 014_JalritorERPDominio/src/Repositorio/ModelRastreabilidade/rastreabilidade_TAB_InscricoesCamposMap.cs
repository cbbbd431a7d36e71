/*
 * Maps the rastreabilidade_TAB_InscricoesCampos entity for Entity Framework to table
 * TAB_InscricoesCampos in schema rastreabilidade, setting its key, decimal precision and two
 * required one-to-many relations.
 */
using System.ComponentModel.DataAnnotations;
using System.Data.Entity.ModelConfiguration;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade
{
    internal class rastreabilidade_TAB_InscricoesCamposMap : EntityTypeConfiguration<rastreabilidade_TAB_InscricoesCampos>
    {
        public rastreabilidade_TAB_InscricoesCamposMap()
        {
			this.ToTable("TAB_InscricoesCampos", "rastreabilidade");
			this.HasKey(s => s.Cod);

			// Precision 15, scale 2 allows 13 digits before the decimal point and two after.
			this.Property(e => e.Area).HasPrecision(15, 2);
			this.Property(e => e.ProducaoEstimada).HasPrecision(15, 2);

			// With cascade off, deleting a row that still has dependent rows is rejected by the
			// database.
			this.HasMany(e => e.rastreabilidade_TAB_LaudosVisitas)
				.WithRequired(e => e.rastreabilidade_TAB_InscricoesCampos)
				.HasForeignKey(e => e.CodInscricoesCampos)
				.WillCascadeOnDelete(false);

			this.HasMany(e => e.TAB_ProducoesSementesItensInscricoesCampos)
				.WithRequired(e => e.TAB_InscricoesCampos)
				.HasForeignKey(e => e.CodInscricoesCampos)
				.WillCascadeOnDelete(false);
		}
    }
}
