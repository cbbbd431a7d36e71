/*
 * Maps the pre-sale status entity to its table, keyed by Cod, and declares five one-to-many links
 * to it, none cascading on delete. TAB_ECommerce references this status twice, once for Entrada
 * and once for BaixaTitulo.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	/// <summary>
	/// Entity Type Configuration for <see cref="TAB_PreVendaConfiguradorStatus"/>.
	/// </summary>
	internal class TAB_PreVendaConfiguradorStatusMap : EntityTypeConfiguration<TAB_PreVendaConfiguradorStatus>
	{
		public TAB_PreVendaConfiguradorStatusMap()
		{
			ToTable("TAB_PreVendaConfiguradorStatus");
			HasKey(s => s.Cod);
// The two TAB_ECommerce links each name their own navigation pair and key column, because EF
// cannot pair two navigations between the same two types by convention.
HasMany(e => e.TAB_ECommerce_Entrada).WithOptional(e => e.TAB_PreVendaConfiguradorStatus_Entrada).HasForeignKey(e => e.CodPreVendaConfiguradorStatusEntrada).WillCascadeOnDelete(false);
HasMany(e => e.TAB_ECommerce_BaixaTitulo).WithOptional(e => e.TAB_PreVendaConfiguradorStatus_BaixaTitulo).HasForeignKey(e => e.CodPreVendaConfiguradorStatusBaixaTitulo).WillCascadeOnDelete(false);
HasMany(e => e.TAB_ECommerceStatus).WithOptional(e => e.TAB_PreVendaConfiguradorStatus).HasForeignKey(e => e.CodPreVendaStatus).WillCascadeOnDelete(false);
// Required links make CodPreVendaStatus non-nullable, and with cascade off the database refuses to
// delete a status that these rows still reference.
HasMany(e => e.TAB_UsuariosPreVendaStatus).WithRequired(e => e.TAB_PreVendaConfiguradorStatus).HasForeignKey(e => e.CodPreVendaStatus).WillCascadeOnDelete(false);
HasMany(e => e.TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus).WithRequired(e => e.TAB_PreVendaConfiguradorStatus).HasForeignKey(e => e.CodPreVendaStatus).WillCascadeOnDelete(false);
		}
	}
}
