/*
 * Maps agrotoxico_TAB_Receita onto agrotoxico.TAB_Receita, keyed by Cod. It gives both dose
 * decimals a precision of 15,4 and links the receita to its diagnostics.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    internal class agrotoxico_TAB_ReceitaMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<agrotoxico_TAB_Receita>
    {
        public agrotoxico_TAB_ReceitaMap()
        {
            this.ToTable("TAB_Receita", "agrotoxico");
            this.HasKey(s => s.Cod);
            this.Property(s => s.DosePotencial).HasPrecision(15, 4);
            this.Property(s => s.ConversorDose).HasPrecision(15, 4);
            // CodReceita is optional, so a diagnostic may exist with no receita. Deleting a
            // receita does not delete its diagnostics in the database.
            this.HasMany(e => e.agrotoxico_TAB_ReceitaDiagnosticos).WithOptional(e => e.agrotoxico_TAB_Receita).HasForeignKey(e => e.CodReceita).WillCascadeOnDelete(false);
        }
    }
}
