/*
 * Entity Framework 6 fluent configuration that maps TAB_ProducoesLote to its table, keyed on Cod,
 * with its quantity held as money.
 */
#pragma warning disable CS1591

#region Imports

using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;


#endregion

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	internal class TAB_ProducoesLoteMap : EntityTypeConfiguration<TAB_ProducoesLote>
	{
		public TAB_ProducoesLoteMap()
		{
			#region TableMapping

			ToTable("TAB_ProducoesLote");

			#endregion

			#region PrimaryKeys

			HasKey(s => s.Cod);

			#endregion

			#region Mapping

			// This quantity keeps only four decimals, unlike the ten kept by the component-lot
			// quantity.
			Property(e => e.Quantidade).HasPrecision(19, 4).HasColumnType("money");

			#endregion
		}
	}
}
