/*
 * Maps TAB_MDFeSeguroCarga to its table with key Cod, and its link to TAB_MDFe is set from the
 * TAB_MDFe side.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_MDFeSeguroCargaMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_MDFeSeguroCarga>
	{
		public TAB_MDFeSeguroCargaMap()
		{
			// Table & Column Mappings
			ToTable("TAB_MDFeSeguroCarga");
			HasKey(s => s.Cod);
		}
	}
}
