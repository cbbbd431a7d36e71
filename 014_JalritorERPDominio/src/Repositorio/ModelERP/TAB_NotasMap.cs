/*
 * Configures how the TAB_Notas entity is persisted: its table and key, the SQL column types and
 * precision of its amount, weight, tax-base and tax fields, and the many dependent collections
 * that point back to it. Most of these fields are SQL Server money columns, while a few use plain
 * decimal precision. Every relationship has delete cascading turned off. Most relationships let
 * the dependent's foreign key be null, and a handful make it required.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{ 
	internal class TAB_NotasMap : EntityTypeConfiguration<TAB_Notas>
	{
		public TAB_NotasMap()
		{
			this.ToTable("TAB_Notas"); 
			this.HasKey(s => s.Cod);			
			// money is SQL Server's fixed-point type with four decimal places, consistent with the
			// precision 19, scale 4 set alongside it; the weight fields share this type with the
			// monetary ones.
			this.Property(e => e.PesoBruto).HasPrecision(19, 4).HasColumnType("money");
			this.Property(e => e.PesoLiquido).HasPrecision(19, 4).HasColumnType("money");
			this.Property(e => e.ValorDesconto).HasPrecision(19, 4).HasColumnType("money");
			this.Property(e => e.ValorAcrescimo).HasPrecision(19, 4).HasColumnType("money");
			this.Property(e => e.ValorFrete).HasPrecision(19, 4).HasColumnType("money");
			this.Property(e => e.ValorContabil).HasPrecision(19, 4).HasColumnType("money");
			this.Property(e => e.ValorTotalProduto).HasPrecision(19, 4).HasColumnType("money");
			this.Property(e => e.ValorTotalServico).HasPrecision(19, 4).HasColumnType("money");
			this.Property(e => e.ValorFunrural).HasPrecision(19, 4).HasColumnType("money");
			this.Property(e => e.ValorINSS).HasPrecision(19, 4).HasColumnType("money");
			this.Property(e => e.ValorSenar).HasPrecision(19, 4).HasColumnType("money");
			this.Property(e => e.ValorRoyalties).HasPrecision(19, 4).HasColumnType("money");
			// These two are plain decimal columns, not money: scale 2 keeps two decimal places, so
			// precision 20, scale 2 allows eighteen integer digits.
			this.Property(e => e.BaseCalculoINSS).HasPrecision(20, 2);
			this.Property(e => e.DescontoPontosFidelidade).HasPrecision(18, 2);
			this.Property(e => e.BaseCalculoCSLL).HasPrecision(15, 2).HasColumnType("money");
			// Only the column type is set here, so ValorCSLL takes money's own fixed precision.
			this.Property(e => e.ValorCSLL).HasColumnType("money");
			this.Property(e => e.BaseCalculoIRRF).HasPrecision(15, 2).HasColumnType("money");
			this.Property(e => e.ValorIRF).HasColumnType("money");
			this.Property(e => e.BaseCalculoCOFINSRetencao).HasPrecision(15, 2).HasColumnType("money");
			this.Property(e => e.ValorCOFINSRetencao).HasPrecision(15, 2).HasColumnType("money");
			this.Property(e => e.BaseCalculoPISRetencao).HasPrecision(15, 2).HasColumnType("money");
			this.Property(e => e.ValorPISRetencao).HasPrecision(15, 2).HasColumnType("money");
			
			// Relacionamentos
			this.HasMany(e => e.TAB_ClientesPontosFidelidade).WithOptional(e => e.TAB_Notas).HasForeignKey(e => e.CodNotas).WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_ContratosDetalhesFaturamentoVenda).WithOptional(e => e.TAB_Notas).HasForeignKey(e => e.CodNotas).WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_ContratosGraosCPRBaixas).WithOptional(e => e.TAB_Notas).HasForeignKey(e => e.CodNotas).WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_ICMGuiasDocumentos).WithOptional(e => e.TAB_Notas).HasForeignKey(e => e.CodNotas).WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_Kardex).WithOptional(e => e.TAB_Notas).HasForeignKey(e => e.CodNotas).WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_NotasArquivos).WithOptional(e => e.TAB_Notas).HasForeignKey(e => e.CodNotas).WillCascadeOnDelete(false);
			// This side is required, so each TAB_NotasAssinaturas row must carry a non-null
			// CodNotas; the same holds below for TAB_NotasItensRessarcimentoICMSST,
			// TAB_SIGEPObjetos and agrotoxico_TAB_NotasIntegracoes.
			this.HasMany(e => e.TAB_NotasAssinaturas).WithRequired(e => e.TAB_Notas).HasForeignKey(e => e.CodNotas).WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_NotasCentrosCusto).WithOptional(e => e.TAB_Notas).HasForeignKey(e => e.CodNotas).WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_NotasFormasPagamento).WithOptional(e => e.TAB_Notas).HasForeignKey(e => e.CodNotas).WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_NotasItens).WithOptional(e => e.TAB_Notas).HasForeignKey(e => e.CodNotas).WillCascadeOnDelete(false);
			// This collection links through CodNotasCTE and the TAB_NotasCTE navigation, while the
			// next one links through CodNotas. Giving each its own key and navigation keeps the
			// two associations separate.
			this.HasMany(e => e.TAB_NotasItensRateioFreteCTe_CTE).WithOptional(e => e.TAB_NotasCTE).HasForeignKey(e => e.CodNotasCTE).WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_NotasItensRateioFreteCTe_Referenciada).WithOptional(e => e.TAB_Notas).HasForeignKey(e => e.CodNotas).WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_NotasItensRessarcimentoICMSST).WithRequired(e => e.TAB_Notas).HasForeignKey(e => e.CodNotas).WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_NotasImpostosProvenienteDocumentoFiscal).WithOptional(e => e.TAB_Notas).HasForeignKey(e => e.CodNotas).WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_NotasReferenciadas).WithOptional(e => e.TAB_Notas).HasForeignKey(e => e.CodNotas).WillCascadeOnDelete(false);
			// Likewise, origin references use CodNotaOrigem and TAB_Notas_Origem, separate from
			// the CodNotas link on the line before.
			this.HasMany(e => e.TAB_NotasReferenciadasOrigem).WithOptional(e => e.TAB_Notas_Origem).HasForeignKey(e => e.CodNotaOrigem).WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_ProdutosValorComercialMovimentacao).WithOptional(e => e.TAB_Notas).HasForeignKey(e => e.CodNotas).WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_ProdutosVendaCompraFutura).WithOptional(e => e.TAB_Notas).HasForeignKey(e => e.CodNotas).WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_FinanceiroTitulos).WithOptional(e => e.TAB_Notas).HasForeignKey(e => e.CodNotas).WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_SIGEPObjetos).WithRequired(e => e.TAB_Notas).HasForeignKey(e => e.CodNotas).WillCascadeOnDelete(false); 
			this.HasMany(e => e.agrotoxico_TAB_NotasIntegracoes).WithRequired(e => e.TAB_Notas).HasForeignKey(e => e.CodNotas).WillCascadeOnDelete(false); 
		}		
	} 	
 } 
