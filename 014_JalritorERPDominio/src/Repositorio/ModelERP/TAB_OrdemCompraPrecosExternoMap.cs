/*
 * Maps TAB_OrdemCompraPrecosExterno to its table with key Cod and stores its six price, discount
 * and tax amounts as money columns with four decimal places.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_OrdemCompraPrecosExternoMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_OrdemCompraPrecosExterno>
	{
		public TAB_OrdemCompraPrecosExternoMap()
		{
			// Table & Column Mappings
			ToTable("TAB_OrdemCompraPrecosExterno");
			HasKey(s => s.Cod);
			Property(e => e.ValorUnitario).HasPrecision(19, 4).HasColumnType("money");
			// DescontoPercentual shares the money type of the amounts, so a percentage such as
			// 12.5 is held as 12.5000.
			Property(e => e.DescontoPercentual).HasPrecision(19, 4).HasColumnType("money");
			Property(e => e.DescontoUnitario).HasPrecision(19, 4).HasColumnType("money");
			Property(e => e.IPI).HasPrecision(19, 4).HasColumnType("money");
			Property(e => e.ST).HasPrecision(19, 4).HasColumnType("money");
			Property(e => e.ICMS).HasPrecision(19, 4).HasColumnType("money");
		}
	}
}
