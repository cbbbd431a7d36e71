/*
 * Maps TAB_FinanceiroTitulosArquivos to its own table and makes Cod its primary key, with no other
 * column or relationship settings.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_FinanceiroTitulosArquivosMap : EntityTypeConfiguration<TAB_FinanceiroTitulosArquivos>
	{
		public TAB_FinanceiroTitulosArquivosMap()
		{
			// Table & Column Mappings
			ToTable("TAB_FinanceiroTitulosArquivos");
			HasKey(s => s.Cod);
		}
	}
}
