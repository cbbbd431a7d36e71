/*
 * Entity Framework 6 fluent configuration for TAB_OrdemCompra that sets its table and Cod key and
 * declares three one-to-many links to child tables. Cascade delete is off on each link, so child
 * rows are never removed by the database when an order is deleted.
 */
#pragma warning disable CS1591

#region Imports

using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;


#endregion

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	internal class TAB_OrdemCompraMap : EntityTypeConfiguration<TAB_OrdemCompra>
	{
		public TAB_OrdemCompraMap()
		{
			#region TableMapping

			ToTable("TAB_OrdemCompra");

			#endregion

			#region PrimaryKeys

			HasKey(s => s.Cod);

			#endregion

			#region Mapping

			// Approver-status rows are required children and reference the order through
			// CodOrdemCompras, spelled with a final s.
			HasMany(e => e.TAB_OrdemCompraAprovadoresStatus).WithRequired(e => e.TAB_OrdemCompra).HasForeignKey(e => e.CodOrdemCompras).WillCascadeOnDelete(false);
			// Items are optional children, so CodOrdemCompra may be null and an item can exist
			// without an order; note the singular foreign key name here.
			HasMany(e => e.TAB_OrdemCompraItens).WithOptional(e => e.TAB_OrdemCompra).HasForeignKey(e => e.CodOrdemCompra).WillCascadeOnDelete(false);
			HasMany(e => e.TAB_OrdemCompraAcessoExterno).WithRequired(e => e.TAB_OrdemCompra).HasForeignKey(e => e.CodOrdemCompras).WillCascadeOnDelete(false);

			#endregion
		}
	}
}
