using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    // Inicio: Class de mapeamento da tabela TAB_Equipamentos do database agrotoxico

    internal class agrotoxico_TAB_EquipamentosMap : EntityTypeConfiguration<agrotoxico_TAB_Equipamentos>
    {
        /// <summary>
        /// Equipment is referenced by application type rows, by prescription recommendations, and
        /// by order and invoice items. Cascade is off on every link, so deleting equipment that is
        /// in use fails instead of removing those rows.
        /// </summary>
        public agrotoxico_TAB_EquipamentosMap()
        {
                  
            // Definição do Nome da tabela
            this.ToTable("TAB_Equipamentos", "agrotoxico");
            
            // Definição da PK
            this.HasKey(s => s.Cod);
            
            // Foreign Keys
            this.HasMany(e => e.agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos).WithRequired(e => e.agrotoxico_TAB_Equipamentos).HasForeignKey(e => e.CodEquipamentos).WillCascadeOnDelete(false); // TAB_TiposAplicacaoAgrotoxicosEquipamentos(TAB_Equipamentos)
            // CodEquipamentos is optional here, so a recommendation may have no equipment and keep
            // a null key.
            this.HasMany(e => e.agrotoxico_TAB_ReceitaAgronomicaRecomendacoes).WithOptional(e => e.agrotoxico_TAB_Equipamentos).HasForeignKey(e => e.CodEquipamentos).WillCascadeOnDelete(false); // TAB_ReceitaAgronomicaRecomendacoes(TAB_Equipamentos)
            // Invoice items and order items may leave CodEquipamentos null; equipment is not
            // required to sell an item.
            this.HasMany(e => e.TAB_NotasItens).WithOptional(e => e.agrotoxico_TAB_Equipamentos).HasForeignKey(e => e.CodEquipamentos).WillCascadeOnDelete(false); // TAB_NotasItens(TAB_Equipamentos)
            this.HasMany(e => e.TAB_PedidosItens).WithOptional(e => e.agrotoxico_TAB_Equipamentos).HasForeignKey(e => e.CodEquipamentos).WillCascadeOnDelete(false); // TAB_PedidosItens(TAB_Equipamentos)
        }
    }

    // Fim: Class de mapeamento da tabela TAB_Equipamentos do database agrotoxico

}
