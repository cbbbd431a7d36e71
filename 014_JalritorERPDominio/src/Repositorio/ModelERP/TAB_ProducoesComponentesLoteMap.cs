/*
 * Entity Framework 6 fluent configuration that maps TAB_ProducoesComponentesLote to its table,
 * keyed on Cod, with a high-precision quantity.
 */
#pragma warning disable CS1591

#region Imports

using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;


#endregion

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	internal class TAB_ProducoesComponentesLoteMap : EntityTypeConfiguration<TAB_ProducoesComponentesLote>
	{
		public TAB_ProducoesComponentesLoteMap()
		{
			#region TableMapping

			ToTable("TAB_ProducoesComponentesLote");

			#endregion

			#region PrimaryKeys

			HasKey(s => s.Cod);

			#endregion

			#region Mapping

			// Numeric 23,10 keeps thirteen integer digits and ten decimals, so 0.0000012345 is
			// stored exactly, where the money columns elsewhere would keep only 0.0000.
			Property(e => e.Quantidade).HasPrecision(23, 10).HasColumnType("numeric");

			#endregion
		}
	}
}
