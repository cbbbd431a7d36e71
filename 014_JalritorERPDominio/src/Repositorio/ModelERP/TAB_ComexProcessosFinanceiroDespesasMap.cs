/*
 * Maps expense rows for Entity Framework 6, keyed on Cod, with Valor as decimal(13,2), which
 * allows 11 integer digits and 2 decimals. Each TAB_ComexProcessosDespesasProdutosRateio row
 * requires an expense, while a TAB_FinanceiroTitulos row may have none and then leaves
 * CodComexProcessosFinanceiroDespesas null.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    
    internal class TAB_ComexProcessosFinanceiroDespesasMap : EntityTypeConfiguration<TAB_ComexProcessosFinanceiroDespesas>
    {
        public TAB_ComexProcessosFinanceiroDespesasMap()
        {
			this.ToTable("TAB_ComexProcessosFinanceiroDespesas");
			// No relationship here cascades on delete, so dependent rows are never removed along
			// with an expense.
			this.HasKey<int>(s => s.Cod);

			// Properties
			this.Property(e => e.Valor).HasPrecision(13, 2);

			// Relationships
			this.HasMany<TAB_ComexProcessosDespesasProdutosRateio>(e => e.TAB_ComexProcessosDespesasProdutosRateio)
				.WithRequired(e => e.TAB_ComexProcessosFinanceiroDespesas)
				.HasForeignKey(e => e.CodComexDespesas)
				.WillCascadeOnDelete(false);

			// Relationships
			this.HasMany<TAB_FinanceiroTitulos>(e => e.TAB_FinanceiroTitulos)
				.WithOptional(e => e.TAB_ComexProcessosFinanceiroDespesas)
				.HasForeignKey(e => e.CodComexProcessosFinanceiroDespesas)
				.WillCascadeOnDelete(false);

        }
    }
}
