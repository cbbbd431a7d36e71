#pragma warning disable CS1591

#region Imports

using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;


#endregion

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	internal class TAB_OrdemCompraClientesMap : EntityTypeConfiguration<TAB_OrdemCompraClientes>
	{
		public TAB_OrdemCompraClientesMap()
		{
			#region TableMapping

			ToTable("TAB_OrdemCompraClientes");

			#endregion

			#region PrimaryKeys

			HasKey(s => s.Cod);

			#endregion

			#region Mapping

			// Frete is stored as a SQL Server money column, so values keep at most four decimal
			// places.
			Property(e => e.Frete).HasPrecision(19, 4).HasColumnType("money");


			#endregion
		}
	}
}
