/*
 * Maps TAB_Cotacoes to its table with key Cod.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_CotacoesMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_Cotacoes>
	{
		public TAB_CotacoesMap()
		{
			// Table & Column Mappings
			ToTable("TAB_Cotacoes");
			HasKey(s => s.Cod);
			// Precision 8 and scale 4 allow at most 9999.9999.
			Property(s => s.Valor).HasPrecision(8, 4);
		}
	}
}
