/*
 * Configures the Entity Framework mapping of frota_TAB_Contas to table TAB_Contas in schema frota,
 * keyed on Cod. It also makes an account the optional parent of vehicle entries and fueling
 * records, each pointing back through a nullable CodContas.
 */
using System.Data.Entity.ModelConfiguration;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Repositorio.ModelFrota
{
    internal class frota_TAB_ContasMap : EntityTypeConfiguration<frota_TAB_Contas>
    {
        public frota_TAB_ContasMap()
        {
            // Primary Key
            this.HasKey(s => s.Cod);

            // Table & Column Mappings
            this.ToTable("TAB_Contas", "frota");
            // WithOptional lets an entry or fueling record exist without an account, and deleting
            // an account does not delete them.
            this.HasMany(e => e.frota_TAB_VeiculosLancamentos)
                .WithOptional(e => e.frota_TAB_Contas)
                .HasForeignKey(e => e.CodContas)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.frota_TAB_VeiculosAbastecimentos)
                .WithOptional(e => e.frota_TAB_Contas)
                .HasForeignKey(e => e.CodContas)
                .WillCascadeOnDelete(false);


        }
    }
}
