/*
 * Entity Framework 6 fluent configuration that maps TAB_PedidosItensLote to its table, keyed on
 * Cod, with its quantity held as money.
 */
#pragma warning disable CS1591

#region Imports

using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;


#endregion

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	internal class TAB_PedidosItensLoteMap : EntityTypeConfiguration<TAB_PedidosItensLote>
	{
		public TAB_PedidosItensLoteMap()
		{
			#region TableMapping

			ToTable("TAB_PedidosItensLote");

			#endregion

			#region PrimaryKeys

			HasKey(s => s.Cod);

			#endregion

			#region Mapping

			// A quantity in a money column carries at most four decimals, so 1.23456 units would
			// be stored to four places.
			Property(e => e.Quantidade).HasPrecision(19, 4).HasColumnType("money");

			#endregion
		}
	}
}
