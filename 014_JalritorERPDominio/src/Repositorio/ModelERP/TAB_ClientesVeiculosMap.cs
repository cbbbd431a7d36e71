/*
 * Configures how Entity Framework stores TAB_ClientesVeiculos: its table, the key Cod, two money
 * columns, and three one-to-many links to frota_TAB_Viagens, frota_TAB_VeiculosAbastecimentos and
 * frota_TAB_VeiculosLancamentos.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ClientesVeiculosMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_ClientesVeiculos>
	{
		public TAB_ClientesVeiculosMap()
		{
			// Table & Column Mappings
			ToTable("TAB_ClientesVeiculos");
			HasKey(s => s.Cod);
			// CapacidadeCarga and Tara become SQL Server money columns with four decimal places.
			Property(s => s.CapacidadeCarga).HasPrecision(19, 4).HasColumnType("money");
			Property(s => s.Tara).HasPrecision(19, 4).HasColumnType("money");

			// Relationship Mappings
			HasMany(e => e.frota_TAB_Viagens).WithOptional(e => e.TAB_ClientesVeiculos).HasForeignKey(e => e.CodClientesVeiculos);
			// In all three links CodClientesVeiculos is optional, so child rows may have no
			// vehicle, and deleting a vehicle does not cascade to them.
			HasMany(e => e.frota_TAB_VeiculosAbastecimentos).WithOptional(e => e.TAB_ClientesVeiculos).HasForeignKey(e => e.CodClientesVeiculos);
			HasMany(e => e.frota_TAB_VeiculosLancamentos).WithOptional(e => e.TAB_ClientesVeiculos).HasForeignKey(e => e.CodClientesVeiculos);
		}
	}
}
