/*
 * Maps TAB_ConfiguradorFasesObra to its table with key Cod and declares three optional one-to-many
 * relationships, one for each foreign key: CodPavimento, CodFase and CodSubFase.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ConfiguradorFasesObraMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_ConfiguradorFasesObra>
	{
		public TAB_ConfiguradorFasesObraMap()
		{
			// Table & Column Mappings
			ToTable("TAB_ConfiguradorFasesObra");
			HasKey(s => s.Cod);

			// Relationship Mappings
			HasMany(e => e.TAB_ConfiguradorFasesObraPavimento).WithOptional(e => e.TAB_ConfiguradorFasesObraPavimento).HasForeignKey(e => e.CodPavimento).WillCascadeOnDelete(false);
			// Cascade delete is off on all three links, so a row still referenced through
			// CodPavimento, CodFase or CodSubFase needs those references cleared or removed before
			// it can be deleted.
			HasMany(e => e.TAB_ConfiguradorFasesObraFase).WithOptional(e => e.TAB_ConfiguradorFasesObraFase).HasForeignKey(e => e.CodFase).WillCascadeOnDelete(false);
			HasMany(e => e.TAB_ConfiguradorFasesObraSubFase).WithOptional(e => e.TAB_ConfiguradorFasesObraSubFase).HasForeignKey(e => e.CodSubFase).WillCascadeOnDelete(false);
		}
	}
}
