/*
 * Entity Framework 6 fluent configuration that maps TAB_OrdemCompraItens to its table with Cod as
 * key, sets its quantity column type and links each item to its external price rows.
 */
#pragma warning disable CS1591

#region Imports

using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;


#endregion

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	internal class TAB_OrdemCompraItensMap : EntityTypeConfiguration<TAB_OrdemCompraItens>
	{
		public TAB_OrdemCompraItensMap()
		{
			#region TableMapping

			ToTable("TAB_OrdemCompraItens");

			#endregion

			#region PrimaryKeys

			HasKey(s => s.Cod);

			#endregion

			#region Mapping

			Property(e => e.Quantidade).HasPrecision(19, 4).HasColumnType("money");        
			// WithRequired makes CodOrdemCompraItens non-nullable, so every external price row
			// must point to an item; with cascade off, an item that still has such rows cannot be
			// deleted by the database.
			HasMany(e => e.TAB_OrdemCompraPrecosExterno).WithRequired(e => e.TAB_OrdemCompraItens).HasForeignKey(e => e.CodOrdemCompraItens).WillCascadeOnDelete(false);


			#endregion
		}
	}
}
