/*
 * Maps contamination factors to rastreabilidade.TAB_LaudosVistoriasFatoresContaminacao and makes
 * each factor the required parent of the inspections that point to it through
 * CodLaudosVistoriasFatoresContaminacao.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade
{
    internal class rastreabilidade_TAB_LaudosVistoriasFatoresContaminacaoMap : EntityTypeConfiguration<rastreabilidade_TAB_LaudosVistoriasFatoresContaminacao>
    {
        public rastreabilidade_TAB_LaudosVistoriasFatoresContaminacaoMap()
		{
			// Primary Key
            this.ToTable("TAB_LaudosVistoriasFatoresContaminacao", "rastreabilidade");
			this.HasKey(s => s.Cod);
            // With cascade off, a factor that an inspection still references cannot be deleted
            // until those inspections point elsewhere or are removed.
            this.HasMany(e => e.rastreabilidade_TAB_LaudosVistorias)
                .WithRequired(e => e.rastreabilidade_TAB_LaudosVistoriasFatoresContaminacao)
                .HasForeignKey(e => e.CodLaudosVistoriasFatoresContaminacao)
                .WillCascadeOnDelete(false);

        }
    }
}
