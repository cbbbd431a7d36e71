using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    // Inicio: Class de mapeamento da tabela TAB_UnidadesMedidas do database agrotoxico

    internal class agrotoxico_TAB_UnidadesMedidasMap : EntityTypeConfiguration<agrotoxico_TAB_UnidadesMedidas>
    {
        /// <summary>
        /// A unit of measure can be referenced in two roles by the same prescription diagnosis row:
        /// once for area and once for dosage. Each role has its own navigation pair and key column.
        /// </summary>
        public agrotoxico_TAB_UnidadesMedidasMap()
        {
                  
            // Definição do Nome da tabela
            this.ToTable("TAB_UnidadesMedidas", "agrotoxico");
            
            // Definição da PK
            this.HasKey(s => s.Cod);
            
            // Foreign Keys
            this.HasMany(e => e.agrotoxico_TAB_UnidadesMedidasIntegracoes).WithRequired(e => e.agrotoxico_TAB_UnidadesMedidas).HasForeignKey(e => e.CodUnidadesMedidas).WillCascadeOnDelete(false); // TAB_UnidadesMedidasIntegracoes(TAB_UnidadesMedidas)
            // The area-to-treat unit is optional, so CodUnidadesMedidasAreaTratar may be null.
            this.HasMany(e => e.agrotoxico_TAB_ReceitaDiagnosticos_AreaTratar).WithOptional(e => e.agrotoxico_TAB_UnidadesMedidas_AreaTratar).HasForeignKey(e => e.CodUnidadesMedidasAreaTratar).WillCascadeOnDelete(false); // TAB_ReceitaDiagnosticos(TAB_UnidadesMedidas_CodUnidadesMedidasAreaTratar)
            // The dosage unit uses a separate column, CodUnidadesMedidasDosagem, which is also
            // optional. Keeping two distinct pairs here lets both roles point to the same table.
            this.HasMany(e => e.agrotoxico_TAB_ReceitaDiagnosticos_Dosagem).WithOptional(e => e.agrotoxico_TAB_UnidadesMedidas_Dosagem).HasForeignKey(e => e.CodUnidadesMedidasDosagem).WillCascadeOnDelete(false); // TAB_ReceitaDiagnosticos(TAB_UnidadesMedidas_CodUnidadesMedidasDosagem)
        }
    }

    // Fim: Class de mapeamento da tabela TAB_UnidadesMedidas do database agrotoxico

}
