/*
 * Defines for Entity Framework 6 the table, key and money column scales of a process row, and its
 * role as parent of most other Comex tables. Seven child types must each name a process through
 * CodComexProcessos. TAB_FinanceiroTitulos, TAB_Notas and TAB_NotasItens rows may name one process
 * or none. Every relationship has cascade delete turned off, so a process can only be removed once
 * its required children are gone or reassigned.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    
    internal class TAB_ComexProcessosMap : EntityTypeConfiguration<TAB_ComexProcessos>
    {
        public TAB_ComexProcessosMap()
        {
			this.ToTable("TAB_ComexProcessos");
			// Every child relationship in this map uses a column named CodComexProcessos as its
			// foreign key to this Cod.
			this.HasKey<int>(s => s.Cod);

			// Properties
			this.Property(e => e.FreteMaritimo).HasPrecision(13, 2);
			// These amounts are decimal(13,2), so the largest value is 99,999,999,999.99.
			this.Property(e => e.ValorDI).HasPrecision(13, 2);
			// Only TaxaDI keeps four decimal places, which leaves it 9 integer digits.
			this.Property(e => e.TaxaDI).HasPrecision(13, 4);
			this.Property(e => e.ValorDA).HasPrecision(13, 2);
			this.Property(e => e.Nacionalizacao).HasPrecision(13, 2);
			// Observacoes is capped at 5000 characters, and with Entity Framework's default
			// validation on save, a longer string is rejected.
			this.Property(e => e.Observacoes).HasMaxLength(5000);

			// Relationships
			this.HasMany<TAB_ComexProcessosProdutos>(e => e.TAB_ComexProcessosProdutos)
				.WithRequired(e => e.TAB_ComexProcessos)
				.HasForeignKey(e => e.CodComexProcessos)
				.WillCascadeOnDelete(false);

			// Relationships
			this.HasMany<TAB_ComexProcessosContainer>(e => e.TAB_ComexProcessosContainer)
				.WithRequired(e => e.TAB_ComexProcessos)
				.HasForeignKey(e => e.CodComexProcessos)
				.WillCascadeOnDelete(false);

			// Relationships
			this.HasMany<TAB_ComexProcessosDocumentos>(e => e.TAB_ComexProcessosDocumentos)
				.WithRequired(e => e.TAB_ComexProcessos)
				.HasForeignKey(e => e.CodComexProcessos)
				.WillCascadeOnDelete(false);

			// Relationships
			this.HasMany<TAB_ComexProcessosFinanceiroDespesas>(e => e.TAB_ComexProcessosFinanceiroDespesas)
				.WithRequired(e => e.TAB_ComexProcessos)
				.HasForeignKey(e => e.CodComexProcessos)
				.WillCascadeOnDelete(false);

			// Relationships
			this.HasMany<TAB_ComexProcessosFinanceiroPagamentosRecebimentos>(e => e.TAB_ComexProcessosFinanceiroPagamentosRecebimentos)
				.WithRequired(e => e.TAB_ComexProcessos)
				.HasForeignKey(e => e.CodComexProcessos)
				.WillCascadeOnDelete(false);

			// Relationships
			this.HasMany<TAB_ComexProcessosArmazenagem>(e => e.TAB_ComexProcessosArmazenagem)
				.WithRequired(e => e.TAB_ComexProcessos)
				.HasForeignKey(e => e.CodComexProcessos)
				.WillCascadeOnDelete(false);

			// Relationships
			this.HasMany<TAB_FinanceiroTitulos>(e => e.TAB_FinanceiroTitulos)
				.WithOptional(e => e.TAB_ComexProcessos)
				.HasForeignKey(e => e.CodComexProcessos)
				.WillCascadeOnDelete(false);

			// Relationships
			this.HasMany<TAB_Notas>(e => e.TAB_Notas)
				.WithOptional(e => e.TAB_ComexProcessos)
				.HasForeignKey(e => e.CodComexProcessos)
				.WillCascadeOnDelete(false);

			// Relationships
			this.HasMany<TAB_NotasItens>(e => e.TAB_NotasItens)
				.WithOptional(e => e.TAB_ComexProcessos)
				.HasForeignKey(e => e.CodComexProcessos)
				.WillCascadeOnDelete(false);

			// Relationships
			this.HasMany<TAB_ComexProcessosDespesasProdutosRateio>(e => e.TAB_ComexProcessosDespesasProdutosRateio)
				.WithRequired(e => e.TAB_ComexProcessos)
				.HasForeignKey(e => e.CodComexProcessos)
				.WillCascadeOnDelete(false);

        }
    }
}
