/*
 * Maps TAB_EFDContribuicoesSaldosValoresRetidosFonte to its table with key Cod and stores its five
 * retention amounts as money columns.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_EFDContribuicoesSaldosValoresRetidosFonteMap : EntityTypeConfiguration<TAB_EFDContribuicoesSaldosValoresRetidosFonte>
	{
		public TAB_EFDContribuicoesSaldosValoresRetidosFonteMap()
		{
			// Table & Column Mappings
			ToTable("TAB_EFDContribuicoesSaldosValoresRetidosFonte");
			HasKey(s => s.Cod);
			// All five amounts use precision 15 and scale 2, which leaves 13 digits before the
			// decimal point, as in 1234567890123.45.
			Property(s => s.ValorTotalRetencao).HasPrecision(15, 2).HasColumnType("money");
			Property(s => s.ValorRetencaoDeduzida).HasPrecision(15, 2).HasColumnType("money");
			Property(s => s.ValorRetencaoPedidoRestituicao).HasPrecision(15, 2).HasColumnType("money");
			Property(s => s.ValorRetencaoDeclaracaoCompensacao).HasPrecision(15, 2).HasColumnType("money");
			Property(s => s.ValorSaldoRetencao).HasPrecision(15, 2).HasColumnType("money");
		}
	}
}
