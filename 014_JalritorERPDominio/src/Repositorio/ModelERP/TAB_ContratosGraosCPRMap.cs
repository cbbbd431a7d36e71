/*
 * Maps TAB_ContratosGraosCPR keyed on Cod, fixes precision and scale of its decimal columns, and
 * links three dependent collections through CodContratosGraosCPR with cascade delete disabled.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    // TAB_ContratosGraosCPR
    internal class TAB_ContratosGraosCPRMap : EntityTypeConfiguration<TAB_ContratosGraosCPR>
    {
        public TAB_ContratosGraosCPRMap()
        {
            this.ToTable("TAB_ContratosGraosCPR");
            this.HasKey(s => s.Cod);

            // HasPrecision(p, s) gives p total digits with s after the point, so ValorSaca (8, 2)
            // holds at most 999999.99, while ValorTotal and ValorLiquido (12, 2) reach
            // 9999999999.99.
            this.Property(e => e.ValorSaca).HasPrecision(8, 2);
            this.Property(e => e.ValorTotal).HasPrecision(12, 2);
            this.Property(e => e.ValorFunrural).HasPrecision(8, 2);
            this.Property(e => e.ValorSenar).HasPrecision(15, 2);
            this.Property(e => e.ValorLiquido).HasPrecision(12, 2);
            // Both percentage columns (5, 2) stop at 999.99, and ComissaoCorretora (7, 4) keeps
            // four decimals up to 999.9999.
            this.Property(e => e.PercentualAcrescimos).HasPrecision(5, 2);
            this.Property(e => e.PercentualJuros).HasPrecision(5, 2);
            this.Property(e => e.ComissaoCorretora).HasPrecision(7, 4);


            // The only required link here, so TAB_ContratosGraosCPRArquivos rows must be removed
            // before their parent can be deleted.
            this.HasMany(e => e.TAB_ContratosGraosCPRArquivos)
                .WithRequired(e => e.TAB_ContratosGraosCPR)
                .HasForeignKey(e => e.CodContratosGraosCPR)
                .WillCascadeOnDelete(false);

            // These rows may carry a null CodContratosGraosCPR; the reference rows below are also
            // optionally linked to TAB_ContratosGraos, so one row can point to either or both.
            this.HasMany(e => e.TAB_ContratosGraosCPRBaixas)
                .WithOptional(e => e.TAB_ContratosGraosCPR)
                .HasForeignKey(e => e.CodContratosGraosCPR)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ContratosGraosReferenciasContratosGraosCPR)
                .WithOptional(e => e.TAB_ContratosGraosCPR)
                .HasForeignKey(e => e.CodContratosGraosCPR)
                .WillCascadeOnDelete(false);
        }
    }
}
