using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    // Inicio: Class de mapeamento da tabela TAB_UnidadesMedidasIntegracoes do database agrotoxico

    internal class agrotoxico_TAB_UnidadesMedidasIntegracoesMap : EntityTypeConfiguration<agrotoxico_TAB_UnidadesMedidasIntegracoes>
    {
        /// <summary>
        /// Maps unit integration rows keyed by Cod. Their required parent unit is configured from
        /// the unit side.
        /// </summary>
        public agrotoxico_TAB_UnidadesMedidasIntegracoesMap()
        {
                  
            // Definição do Nome da tabela
            this.ToTable("TAB_UnidadesMedidasIntegracoes", "agrotoxico");
            
            // Definição da PK
            this.HasKey(s => s.Cod);
            
        }
    }

    // Fim: Class de mapeamento da tabela TAB_UnidadesMedidasIntegracoes do database agrotoxico

}
