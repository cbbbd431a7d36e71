/*
 * Maps TAB_ProdutosValorComercial to its table and sets the precision of its four commercial value
 * columns.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ProdutosValorComercialMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_ProdutosValorComercial>
	{
		public TAB_ProdutosValorComercialMap()
		{
			// Table & Column Mappings
			ToTable("TAB_ProdutosValorComercial");
			// The composite key allows at most one row per CodEmpresas and CodProdutos pair, and a
			// lookup by key needs both values in this order.
			HasKey(x => new
			{
				x.CodEmpresas,
				x.CodProdutos,

			});
			// Scale 4 of 20 leaves 16 integer digits.
			Property(e => e.ValorComercialAnterior).HasPrecision(20, 4);
			Property(e => e.ValorMedioComercialAnterior).HasPrecision(20, 4);
			Property(e => e.ValorComercial).HasPrecision(20, 4);
			Property(e => e.ValorMedioComercial).HasPrecision(20, 4);
		}
	}
}
