/*
 * Entity Framework 6 fluent configuration that maps TAB_ProducaoLote to its table with Cod as the
 * key.
 */
#pragma warning disable CS1591

#region Imports

using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;


#endregion

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	internal class TAB_ProducaoLoteMap : EntityTypeConfiguration<TAB_ProducaoLote>
	{
		public TAB_ProducaoLoteMap()
		{
			#region TableMapping

			ToTable("TAB_ProducaoLote");

			#endregion

			#region PrimaryKeys

			// The mapping section is empty, so every other column takes its type from conventions.
			HasKey(s => s.Cod);

			#endregion

			#region Mapping


			#endregion
		}
	}
}
