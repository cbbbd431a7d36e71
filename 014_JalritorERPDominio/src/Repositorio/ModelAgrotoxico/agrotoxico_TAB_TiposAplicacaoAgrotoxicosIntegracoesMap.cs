using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    // Inicio: Class de mapeamento da tabela TAB_TiposAplicacaoAgrotoxicosIntegracoes do database agrotoxico

    internal class agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoesMap : EntityTypeConfiguration<agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes>
    {
        /// <summary>
        /// Maps application type integration rows with Cod as the only key. No relations are
        /// declared in this mapping.
        /// </summary>
        public agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoesMap()
        {
                  
            // Definição do Nome da tabela
            this.ToTable("TAB_TiposAplicacaoAgrotoxicosIntegracoes", "agrotoxico");
            
            // Definição da PK
            this.HasKey(s => s.Cod);
            
        }
    }

    // Fim: Class de mapeamento da tabela TAB_TiposAplicacaoAgrotoxicosIntegracoes do database agrotoxico

}
