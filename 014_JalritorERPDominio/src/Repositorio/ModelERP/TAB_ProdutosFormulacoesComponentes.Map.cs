/*
 * Maps TAB_ProdutosFormulacoesComponentes to its table, keyed on Cod, setting numeric and money
 * precision and linking process components to it.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProdutosFormulacoesComponentesMap : EntityTypeConfiguration<TAB_ProdutosFormulacoesComponentes>
    {
        public TAB_ProdutosFormulacoesComponentesMap()
        {
            this.ToTable("TAB_ProdutosFormulacoesComponentes");
            this.HasKey(s => s.Cod);
            // numeric 23,10 leaves 13 integer digits and 10 fractional ones.
            Property(e => e.Quantidade).HasPrecision(23, 10).HasColumnType("numeric");
            // The loss percentage is stored as money with four decimal places.
            Property(e => e.PercentualPerda).HasPrecision(19, 4).HasColumnType("money");
            // The child's foreign key is CodProdutosComponentes, not a name matching this entity,
            // and it may be null.
            HasMany(e => e.TAB_ProcessosComponentes).WithOptional(e => e.TAB_ProdutosFormulacoesComponentes).HasForeignKey(e => e.CodProdutosComponentes).WillCascadeOnDelete(false);
            
        }
    }
}
