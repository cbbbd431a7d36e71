/*
 * Maps the pre-sale configurator entity to its table, keyed by Cod.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	/// <summary>
	/// Entity Type Configuration for <see cref="TAB_PreVendaConfigurador"/>.
	/// </summary>
	internal class TAB_PreVendaConfiguradorMap : EntityTypeConfiguration<TAB_PreVendaConfigurador>
	{
		public TAB_PreVendaConfiguradorMap()
		{
			ToTable("TAB_PreVendaConfigurador");
			HasKey(s => s.Cod);
			// Sets the column length to 100 characters, and EF validation rejects longer values on
			// save.
			Property(x => x.FormulaColunaEstoque).HasMaxLength(100);
		}
	}
}
