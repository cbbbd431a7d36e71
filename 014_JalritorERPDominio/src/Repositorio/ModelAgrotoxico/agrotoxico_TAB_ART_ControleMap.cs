using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    // Inicio: Class de mapeamento da tabela TAB_ART_Controle do database agrotoxico

    internal class agrotoxico_TAB_ART_ControleMap : EntityTypeConfiguration<agrotoxico_TAB_ART_Controle>
    {
        /// <summary>
        /// Maps the control table for technical responsibility records, keyed by Cod. No relations
        /// are declared in this mapping.
        /// </summary>
        public agrotoxico_TAB_ART_ControleMap()
        {
                  
            // Definição do Nome da tabela
            this.ToTable("TAB_ART_Controle", "agrotoxico");
            
            // Definição da PK
            this.HasKey(s => s.Cod);
            
        }
    }

    // Fim: Class de mapeamento da tabela TAB_ART_Controle do database agrotoxico

}
