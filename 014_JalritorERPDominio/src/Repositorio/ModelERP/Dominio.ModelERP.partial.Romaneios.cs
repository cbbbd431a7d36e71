/*
 * Maps TAB_RomaneiosImagens, TAB_RotinasAutomaticasEnvioXmlAcode and TAB_DescontosImpurezas to
 * their tables with Entity Framework 6 fluent configuration. The first two maps set only table and
 * Cod key. The TAB_DescontosImpurezas map also caps Descricao at 200 characters and links the
 * entity to its weight ranges and, twice, to TAB_Romaneios.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	#region TAB_RomaneiosImagens
	internal class TAB_RomaneiosImagensMap : EntityTypeConfiguration<TAB_RomaneiosImagens>
	{
		public TAB_RomaneiosImagensMap()
		{
			ToTable("TAB_RomaneiosImagens");
			// Primary Key
			HasKey(s => s.Cod);
		}
	}
	#endregion TAB_RomaneiosImagens
	#region TAB_RotinasAutomaticasEnvioXmlAcode
	internal class TAB_RotinasAutomaticasEnvioXmlAcodeMap : EntityTypeConfiguration<TAB_RotinasAutomaticasEnvioXmlAcode>
	{
		public TAB_RotinasAutomaticasEnvioXmlAcodeMap()
		{
			ToTable("TAB_RotinasAutomaticasEnvioXmlAcode");
			// Primary Key
			HasKey(s => s.Cod);
		}
	}
	#endregion TAB_RotinasAutomaticasEnvioXmlAcode
	#region TAB_DescontosImpurezas
	internal class TAB_DescontosImpurezasMap : EntityTypeConfiguration<TAB_DescontosImpurezas>
	{
		public TAB_DescontosImpurezasMap()
		{
			ToTable("TAB_DescontosImpurezas");
			// Primary Key
			HasKey(s => s.Cod);
			// Properties
			this.Property(x => x.Descricao)
				.HasMaxLength(200);

			//Relationships
			this.HasMany(e => e.TAB_DescontosImpurezasFaixaPesos)
				.WithRequired(e => e.TAB_DescontosImpurezas)
				.HasForeignKey(e => e.CodDescontoImpureza)
				.WillCascadeOnDelete(false);
			this.HasMany(e => e.TAB_Romaneios)
				.WithOptional(e => e.TAB_DescontosImpurezas)
				.HasForeignKey(e => e.CodDescontoImpurezaImpurezas)
				.WillCascadeOnDelete(false);
			// This is a second link to TAB_Romaneios on a different foreign key. Giving each side
			// its own inverse navigation (TAB_DescontosImpurezas versus TAB_DescontosImpurezas1)
			// lets EF tell the two apart, which it cannot infer by convention, so renaming either
			// navigation must be mirrored here.
			this.HasMany(e => e.TAB_Romaneios1)
				.WithOptional(e => e.TAB_DescontosImpurezas1)
				.HasForeignKey(e => e.CodDescontoImpurezaArdido)
				.WillCascadeOnDelete(false);
		}
	}
	#endregion TAB_DescontosImpurezas
}
