using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    // Inicio: Class de mapeamento da tabela TAB_NotasIntegracoes do database agrotoxico

    internal class agrotoxico_TAB_NotasIntegracoesMap : EntityTypeConfiguration<agrotoxico_TAB_NotasIntegracoes>
    {
        /// <summary>
        /// Maps invoice integration rows with Cod as the only key. No relations are declared for
        /// this table in this mapping.
        /// </summary>
        public agrotoxico_TAB_NotasIntegracoesMap()
        {
                  
            // Definição do Nome da tabela
            this.ToTable("TAB_NotasIntegracoes", "agrotoxico");
            
            // Definição da PK
            this.HasKey(s => s.Cod);
            
        }
    }

    // Fim: Class de mapeamento da tabela TAB_NotasIntegracoes do database agrotoxico

}
