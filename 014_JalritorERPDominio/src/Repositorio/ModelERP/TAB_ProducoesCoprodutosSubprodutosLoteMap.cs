/*
 * Maps TAB_ProducoesCoprodutosSubprodutosLote to its table with key Cod.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ProducoesCoprodutosSubprodutosLoteMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_ProducoesCoprodutosSubprodutosLote>
	{
		public TAB_ProducoesCoprodutosSubprodutosLoteMap()
		{
			// Table & Column Mappings
			ToTable("TAB_ProducoesCoprodutosSubprodutosLote");
			HasKey(s => s.Cod);
			// Quantidade uses a money column, so quantities keep four decimal places, for example
			// 2.3456.
			Property(e => e.Quantidade).HasPrecision(19, 4).HasColumnType("money");
		}
	}
}
