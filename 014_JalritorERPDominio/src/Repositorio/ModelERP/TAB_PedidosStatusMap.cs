/*
 * Maps the order-status entity to its table, keyed by Cod, and declares the two one-to-many links
 * that point back to it, with cascade delete off on both.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	/// <summary>
	/// Entity Type Configuration for <see cref="TAB_PedidosStatus"/>.
	/// </summary>
	internal class TAB_PedidosStatusMap : EntityTypeConfiguration<TAB_PedidosStatus>
	{
		public TAB_PedidosStatusMap()
		{
			ToTable("TAB_PedidosStatus");
			HasKey(s => s.Cod);
// WithOptional makes CodPedidosStatus nullable, so these rows may have no order status, while the
// WithRequired link below makes its key mandatory.
HasMany(e => e.TAB_ECommerceStatus).WithOptional(e => e.TAB_PedidosStatus).HasForeignKey(e => e.CodPedidosStatus).WillCascadeOnDelete(false);
HasMany(e => e.TAB_UsuariosPedidosStatus).WithRequired(e => e.TAB_PedidosStatus).HasForeignKey(e => e.CodPedidosStatus).WillCascadeOnDelete(false);
		}
	}
}
