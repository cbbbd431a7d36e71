using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    // Inicio: Class de mapeamento da tabela TAB_ART do database agrotoxico

    internal class agrotoxico_TAB_ARTMap : EntityTypeConfiguration<agrotoxico_TAB_ART>
    {
        /// <summary>
        /// Maps technical responsibility records, keyed by Cod. No relations are declared in this
        /// mapping.
        /// </summary>
        public agrotoxico_TAB_ARTMap()
        {
                  
            // Definição do Nome da tabela
            this.ToTable("TAB_ART", "agrotoxico");
            
            // Definição da PK
            this.HasKey(s => s.Cod);
            
        }
    }

    // Fim: Class de mapeamento da tabela TAB_ART do database agrotoxico

}
