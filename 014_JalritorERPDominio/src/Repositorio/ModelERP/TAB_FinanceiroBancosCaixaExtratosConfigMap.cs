/*
 * Maps TAB_FinanceiroBancosCaixaExtratosConfig to its table with key Cod.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_FinanceiroBancosCaixaExtratosConfigMap : EntityTypeConfiguration<TAB_FinanceiroBancosCaixaExtratosConfig>
	{
		public TAB_FinanceiroBancosCaixaExtratosConfigMap()
		{
			// Table & Column Mappings
			ToTable("TAB_FinanceiroBancosCaixaExtratosConfig");
			HasKey(s => s.Cod);
			// ValorInicial and ValorFinal are stored as SQL Server money columns with precision 19
			// and four decimal places.
			Property(e => e.ValorInicial).HasPrecision(19, 4).HasColumnType("money");
			Property(e => e.ValorFinal).HasPrecision(19, 4).HasColumnType("money");
		}
	}
}
