/*
 * Maps TAB_ProdutosFormulacoes to its table, keyed on Cod, and declares its four one-to-many
 * links, all using a CodProdutosFormulacoes foreign key on the child side.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProdutosFormulacoesMap : EntityTypeConfiguration<TAB_ProdutosFormulacoes>
    {
        public TAB_ProdutosFormulacoesMap()
        {
            this.ToTable("TAB_ProdutosFormulacoes");
            this.HasKey(s => s.Cod);
            // Components and order items use WithRequired, so their foreign key can't be null;
            // Producoes and ProducoesSementes use WithOptional and may have none. Cascade is off
            // on all four links, so deleting a formulation never removes child rows.
            this.HasMany(e => e.TAB_ProdutosFormulacoesComponentes).WithRequired(e => e.TAB_ProdutosFormulacoes).HasForeignKey(e => e.CodProdutosFormulacoes).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_PedidosItens).WithRequired(e => e.TAB_ProdutosFormulacoes).HasForeignKey(e => e.CodProdutosFormulacoes).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_Producoes).WithOptional(e => e.TAB_ProdutosFormulacoes).HasForeignKey(e => e.CodProdutosFormulacoes).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ProducoesSementes).WithOptional(e => e.TAB_ProdutosFormulacoes).HasForeignKey(e => e.CodProdutosFormulacoes).WillCascadeOnDelete(false);
        }
    }
}
