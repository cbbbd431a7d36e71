/*
 * Maps agrotoxico_TAB_ReceitaDiagnosticos onto the agrotoxico.TAB_ReceitaDiagnosticos table with
 * Cod as its key. It also fixes the precision of Dosagem and links each diagnostic to its
 * recommendations.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    internal class agrotoxico_TAB_ReceitaDiagnosticosMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<agrotoxico_TAB_ReceitaDiagnosticos>
    {
        public agrotoxico_TAB_ReceitaDiagnosticosMap()
        {
            this.ToTable("TAB_ReceitaDiagnosticos", "agrotoxico");
            this.HasKey(s => s.Cod);
            // Precision 15 with scale 4 leaves eleven integer digits and four decimals, so a dose
            // of 2.5 is stored as 2.5000.
            this.Property(s => s.Dosagem).HasPrecision(15, 4);
            // Every recommendation must reference one diagnostic through CodReceitaDiagnosticos.
            // With cascade off, the database will not delete a diagnostic that still has
            // recommendations.
            this.HasMany(e => e.agrotoxico_TAB_ReceitaAgronomicaRecomendacoes).WithRequired(e => e.agrotoxico_TAB_ReceitaDiagnosticos).HasForeignKey(e => e.CodReceitaDiagnosticos).WillCascadeOnDelete(false);
        }
    }
}
