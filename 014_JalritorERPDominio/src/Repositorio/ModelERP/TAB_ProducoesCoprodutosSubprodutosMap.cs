/*
 * Maps TAB_ProducoesCoprodutosSubprodutos with key Cod, sets the precision of Quantidade and
 * CustoMedio, and makes it the optional parent of lot rows and TAB_Kardex rows through
 * CodProducoesCoprodutosSubprodutos.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ProducoesCoprodutosSubprodutosMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_ProducoesCoprodutosSubprodutos>
	{
		public TAB_ProducoesCoprodutosSubprodutosMap()
		{
			// Table & Column Mappings
			ToTable("TAB_ProducoesCoprodutosSubprodutos");
			HasKey(s => s.Cod);
			Property(e => e.Quantidade).HasPrecision(19, 4).HasColumnType("money");
			// Precision 20 and scale 8 keep 12 integer digits and 8 decimals, finer than the four
			// decimals of Quantidade.
			Property(e => e.CustoMedio).HasPrecision(20, 8);

			// Relationship Mappings
			HasMany(e => e.TAB_ProducoesCoprodutosSubprodutosLote).WithOptional(e => e.TAB_ProducoesCoprodutosSubprodutos).HasForeignKey(e => e.CodProducoesCoprodutosSubprodutos).WillCascadeOnDelete(false);
			// Neither link cascades deletes, so lot and TAB_Kardex rows that point here must be
			// cleared or removed first.
			HasMany(e => e.TAB_Kardex).WithOptional(e => e.TAB_ProducoesCoprodutosSubprodutos).HasForeignKey(e => e.CodProducoesCoprodutosSubprodutos).WillCascadeOnDelete(false);
		}
	}
}
