using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    // Inicio: Class de mapeamento da tabela TAB_Diagnosticos do database agrotoxico

    internal class agrotoxico_TAB_DiagnosticosMap : EntityTypeConfiguration<agrotoxico_TAB_Diagnosticos>
    {
        /// <summary>
        /// Diagnoses are parents of their integration rows and of prescription diagnosis rows. Both
        /// links are required, and cascade is off, so a diagnosis that is still referenced cannot
        /// be deleted until its children are removed first.
        /// </summary>
        public agrotoxico_TAB_DiagnosticosMap()
        {
                  
            // Definição do Nome da tabela
            this.ToTable("TAB_Diagnosticos", "agrotoxico");
            
            // Definição da PK
            this.HasKey(s => s.Cod);
            
            // Foreign Keys
            this.HasMany(e => e.agrotoxico_TAB_DiagnosticosIntegracoes).WithRequired(e => e.agrotoxico_TAB_Diagnosticos).HasForeignKey(e => e.CodDiagnosticos).WillCascadeOnDelete(false); // TAB_DiagnosticosIntegracoes(TAB_Diagnosticos)
            // Prescription diagnosis rows must always point to an existing diagnosis through
            // CodDiagnosticos.
            this.HasMany(e => e.agrotoxico_TAB_ReceitaDiagnosticos).WithRequired(e => e.agrotoxico_TAB_Diagnosticos).HasForeignKey(e => e.CodDiagnosticos).WillCascadeOnDelete(false); // TAB_ReceitaDiagnosticos(TAB_Diagnosticos)
        }
    }

    // Fim: Class de mapeamento da tabela TAB_Diagnosticos do database agrotoxico

}
