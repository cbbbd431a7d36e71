using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    // Inicio: Class de mapeamento da tabela TAB_TiposAplicacaoAgrotoxicosEquipamentos do database agrotoxico

    internal class agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentosMap : EntityTypeConfiguration<agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos>
    {
        /// <summary>
        /// Maps the link rows between application types and equipment. Their required link to
        /// equipment is configured from the equipment side.
        /// </summary>
        public agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentosMap()
        {
                  
            // Definição do Nome da tabela
            this.ToTable("TAB_TiposAplicacaoAgrotoxicosEquipamentos", "agrotoxico");
            
            // Definição da PK
            this.HasKey(s => s.Cod);
            
        }
    }

    // Fim: Class de mapeamento da tabela TAB_TiposAplicacaoAgrotoxicosEquipamentos do database agrotoxico

}
