/*
 * Maps TAB_ProdutosValorComercialMovimentacao to its table with the same four value columns as
 * TAB_ProdutosValorComercial.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ProdutosValorComercialMovimentacaoMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_ProdutosValorComercialMovimentacao>
	{
		public TAB_ProdutosValorComercialMovimentacaoMap()
		{
			// Table & Column Mappings
			ToTable("TAB_ProdutosValorComercialMovimentacao");
			// Keyed by Cod alone, unlike TAB_ProdutosValorComercial, so one company and product
			// may have many rows.
			HasKey(s => s.Cod);
			// Precision 20 and scale 4 match TAB_ProdutosValorComercial, so a value fits either
			// table unchanged.
			Property(e => e.ValorComercialAnterior).HasPrecision(20, 4);
			Property(e => e.ValorMedioComercialAnterior).HasPrecision(20, 4);
			Property(e => e.ValorComercial).HasPrecision(20, 4);
			Property(e => e.ValorMedioComercial).HasPrecision(20, 4);
		}
	}
}
