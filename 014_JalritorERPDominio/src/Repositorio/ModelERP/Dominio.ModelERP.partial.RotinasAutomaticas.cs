/*
 * Maps TAB_RotinasAutomaticasEnvioMensagens and its two child entities to their tables with Entity
 * Framework 6 fluent configuration. The parent map declares required one-to-many links to both
 * children on CodRotinasAutomaticasEnvioMensagens, so each child row must point at an existing
 * parent. Cascade is off, so a parent that still has children cannot be deleted until they are
 * removed. The child maps set only the table name and the Cod key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	#region TAB_RotinasAutomaticasEnvioMensagens
	internal class TAB_RotinasAutomaticasEnvioMensagensMap : EntityTypeConfiguration<TAB_RotinasAutomaticasEnvioMensagens>
	{
		public TAB_RotinasAutomaticasEnvioMensagensMap()
		{
			ToTable("TAB_RotinasAutomaticasEnvioMensagens");
			// Primary Key
			HasKey(s => s.Cod);

			//Relationships
			this.HasMany(e => e.TAB_RotinasAutomaticasEnvioMensagensDePara)
				.WithRequired(e => e.TAB_RotinasAutomaticasEnvioMensagens)
				.HasForeignKey(e => e.CodRotinasAutomaticasEnvioMensagens)
				.WillCascadeOnDelete(false);
			// Both children use the same foreign-key column name, each on its own table. Each
			// HasMany must name the matching inverse navigation on that child, or EF creates an
			// extra relationship.
			this.HasMany(e => e.TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes)
				.WithRequired(e => e.TAB_RotinasAutomaticasEnvioMensagens)
				.HasForeignKey(e => e.CodRotinasAutomaticasEnvioMensagens)
				.WillCascadeOnDelete(false);
		}
	}
	#endregion TAB_RotinasAutomaticasEnvioMensagens
	#region TAB_RotinasAutomaticasEnvioMensagensDePara
	internal class TAB_RotinasAutomaticasEnvioMensagensDeParaMap : EntityTypeConfiguration<TAB_RotinasAutomaticasEnvioMensagensDePara>
	{
		public TAB_RotinasAutomaticasEnvioMensagensDeParaMap()
		{
			ToTable("TAB_RotinasAutomaticasEnvioMensagensDePara");
			// Primary Key
			HasKey(s => s.Cod);
		}
	}
	#endregion TAB_RotinasAutomaticasEnvioMensagensDePara
	#region TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes
	internal class TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoesMap : EntityTypeConfiguration<TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes>
	{
		public TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoesMap()
		{
			ToTable("TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes");
			// Primary Key
			HasKey(s => s.Cod);
		}
	}
	#endregion TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes
}
