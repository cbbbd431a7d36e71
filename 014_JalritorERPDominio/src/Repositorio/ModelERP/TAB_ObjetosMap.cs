/*
 * Maps TAB_Objetos to its own table and makes Cod its primary key, with nothing more configured.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ObjetosMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_Objetos>
	{
		public TAB_ObjetosMap()
		{
			// Table & Column Mappings
			ToTable("TAB_Objetos");
			HasKey(s => s.Cod);
		}
	}
}
