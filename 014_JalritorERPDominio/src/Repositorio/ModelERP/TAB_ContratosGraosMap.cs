/*
 * Maps TAB_ContratosGraos keyed on Cod, with an eight-decimal ValorUnitario, and two dependent
 * collections joined through CodContratosGraos without cascading deletes.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    // TAB_ContratosGraos
    internal class TAB_ContratosGraosMap : EntityTypeConfiguration<TAB_ContratosGraos>
    {
        public TAB_ContratosGraosMap()
        {
            this.ToTable("TAB_ContratosGraos");
            this.HasKey(s => s.Cod);
            // Precision (20, 8) matches ValorUnitario in TAB_ContratosGraosFaturar, leaving 12
            // digits before the point.
            this.Property(e => e.ValorUnitario).HasPrecision(20, 8);


            this.HasMany(e => e.TAB_ContratosGraosArquivos)
                .WithRequired(e => e.TAB_ContratosGraos)
                .HasForeignKey(e => e.CodContratosGraos)
                .WillCascadeOnDelete(false);

            // Optional, so a reference row may have a null CodContratosGraos and be tied only to a
            // TAB_ContratosGraosCPR.
            this.HasMany(e => e.TAB_ContratosGraosReferenciasContratosGraosCPR)
                .WithOptional(e => e.TAB_ContratosGraos)
                .HasForeignKey(e => e.CodContratosGraos)
                .WillCascadeOnDelete(false);
        }
    }
}
