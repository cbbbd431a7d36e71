/*
 * Maps process product rows for Entity Framework 6: the table, key Cod, numeric scales and four
 * child sets. LI rows, rateio rows and container link rows must each reference a product, while
 * TAB_NotasItens rows may reference none. Cascade delete is off throughout. A rateio row therefore
 * needs a process, an expense and a product all at once, since each of those three maps declares
 * it as required.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    
    internal class TAB_ComexProcessosProdutosMap : EntityTypeConfiguration<TAB_ComexProcessosProdutos>
    {
        public TAB_ComexProcessosProdutosMap()
        {
			this.ToTable("TAB_ComexProcessosProdutos");
			this.HasKey<int>(s => s.Cod);

			// Properties
			this.Property(e => e.ValorUnitario).HasPrecision(13, 4);
			this.Property(e => e.ValorUnitarioOriginal).HasPrecision(13, 4);
			// Quantidade, Saldo and ValorTotal keep two decimals, while both unit price columns
			// keep four.
			this.Property(e => e.Quantidade).HasPrecision(13, 2);
			this.Property(e => e.Saldo).HasPrecision(13, 2);
			this.Property(e => e.ValorTotal).HasPrecision(13, 2);
			// Percentages are decimal(5,2), so values run up to 999.99; for example, 18% is stored
			// as 18.00.
			this.Property(e => e.PercentualAliquotaICMS).HasPrecision(5, 2);
			this.Property(e => e.PercentualAliquotaIPI).HasPrecision(5, 2);
			// Peso uses the same decimal(15,4) scale as the container weight.
			this.Property(e => e.Peso).HasPrecision(15, 4);

			// Relationships
			this.HasMany<TAB_ComexProcessosProdutosLI>(e => e.TAB_ComexProcessosProdutosLI)
				.WithRequired(e => e.TAB_ComexProcessosProdutos)
				.HasForeignKey(e => e.CodComexProcessosProdutos)
				.WillCascadeOnDelete(false);

			// Relationships
			this.HasMany<TAB_ComexProcessosDespesasProdutosRateio>(e => e.TAB_ComexProcessosDespesasProdutosRateio)
				.WithRequired(e => e.TAB_ComexProcessosProdutos)
				.HasForeignKey(e => e.CodComexProcessosProdutos)
				.WillCascadeOnDelete(false);

			// Relationships
			this.HasMany<TAB_NotasItens>(e => e.TAB_NotasItens)
				.WithOptional(e => e.TAB_ComexProcessosProdutos)
				.HasForeignKey(e => e.CodComexProcessosProdutos)
				.WillCascadeOnDelete(false);

			// Relationships
			this.HasMany<TAB_ComexProcessosProdutosContainer>(e => e.TAB_ComexProcessosProdutosContainer)
				.WithRequired(e => e.TAB_ComexProcessosProdutos)
				.HasForeignKey(e => e.CodComexProcessosProdutos)
				.WillCascadeOnDelete(false);

        }
    }
}
