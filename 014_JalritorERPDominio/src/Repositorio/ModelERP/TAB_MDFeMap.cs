/*
 * Maps TAB_MDFe to its table with key Cod and gives it an optional one-to-many link to
 * TAB_MDFeSeguroCarga through CodMDFe, with cascade delete turned off.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_MDFeMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_MDFe>
	{
		public TAB_MDFeMap()
		{
			// Table & Column Mappings
			ToTable("TAB_MDFe");
			HasKey(s => s.Cod);

			// Relationship Mappings
			HasMany(x => x.TAB_MDFeSeguroCarga).WithOptional(x => x.TAB_MDFe).HasForeignKey(x => x.CodMDFe).WillCascadeOnDelete(false);
		}
	}
}
