/*
 * Entity Framework 6 fluent configuration that maps TAB_PreVendaItensLote to its table, keyed on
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
	internal class TAB_PreVendaItensLoteMap : EntityTypeConfiguration<TAB_PreVendaItensLote>
	{
		public TAB_PreVendaItensLoteMap()
		{
			#region TableMapping

			ToTable("TAB_PreVendaItensLote");

			#endregion

			#region PrimaryKeys

			HasKey(s => s.Cod);

			#endregion

			#region Mapping

			// Money keeps four decimals, so lot quantities finer than 0.0001 cannot be stored.
			Property(e => e.Quantidade).HasPrecision(19, 4).HasColumnType("money");

			#endregion
		}
	}
}
