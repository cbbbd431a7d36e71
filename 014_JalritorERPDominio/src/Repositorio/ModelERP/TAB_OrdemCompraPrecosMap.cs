/*
 * Entity Framework 6 fluent configuration for TAB_OrdemCompraPrecos that sets its table and Cod
 * key and stores each price and tax amount as a SQL Server money column.
 */
#pragma warning disable CS1591

#region Imports

using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;


#endregion

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	internal class TAB_OrdemCompraPrecosMap : EntityTypeConfiguration<TAB_OrdemCompraPrecos>
	{
		public TAB_OrdemCompraPrecosMap()
		{
			#region TableMapping

			ToTable("TAB_OrdemCompraPrecos");

			#endregion

			#region PrimaryKeys

			HasKey(s => s.Cod);

			#endregion

			#region Mapping

			// Precision 19,4 matches the money type, giving fifteen integer digits and four
			// decimals; for example, a price of 12.34567 keeps only four decimal places.
			Property(e => e.Preco).HasPrecision(19, 4).HasColumnType("money");
			Property(e => e.IPI).HasPrecision(19, 4).HasColumnType("money");
			Property(e => e.ICMS).HasPrecision(19, 4).HasColumnType("money");
			Property(e => e.ST).HasPrecision(19, 4).HasColumnType("money");
			Property(e => e.Desconto).HasPrecision(19, 4).HasColumnType("money");
			// DescontoUnitario and DiferencialAliquota follow the same money mapping as the other
			// amounts, so their values share the same scale.
			Property(e => e.DescontoUnitario).HasPrecision(19, 4).HasColumnType("money");
			Property(e => e.DiferencialAliquota).HasPrecision(19, 4).HasColumnType("money");
			#endregion
		}
	}
}
