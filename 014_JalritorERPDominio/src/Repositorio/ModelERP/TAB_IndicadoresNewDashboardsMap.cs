/*
 * Configures Entity Framework 6 for TAB_IndicadoresNewDashboards, the parent of eight child tables
 * that all link through CodIndicadoresNewDashboards. Seven of these require a parent row, while
 * TAB_FiltrosParametrosPersonalizados allows none. No link cascades on delete.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    //Novo Dashboards
    internal class TAB_IndicadoresNewDashboardsMap : EntityTypeConfiguration<TAB_IndicadoresNewDashboards>
    {
        public TAB_IndicadoresNewDashboardsMap()
        {
            this.ToTable("TAB_IndicadoresNewDashboards");
            this.HasKey(s => s.Cod);

            // Because no link cascades, removing a TAB_IndicadoresNewDashboards row first means
            // deleting its rows in every required child table, or the foreign key constraints
            // reject the delete.
            this.HasMany(e => e.TAB_IndicadoresNewDashboardsTextos)
                .WithRequired(e => e.TAB_IndicadoresNewDashboards)
                .HasForeignKey(e => e.CodIndicadoresNewDashboards)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_IndicadoresNew)
                .WithRequired(e => e.TAB_IndicadoresNewDashboards)
                .HasForeignKey(e => e.CodIndicadoresNewDashboards)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_IndicadoresNewUsuarios)
                .WithRequired(e => e.TAB_IndicadoresNewDashboards)
                .HasForeignKey(e => e.CodIndicadoresNewDashboards)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_IndicadoresNewDashboardsFiltros)
                .WithRequired(e => e.TAB_IndicadoresNewDashboards)
                .HasForeignKey(e => e.CodIndicadoresNewDashboards)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_IndicadoresNewDashboardsFiltrosConfiguracoes)
                .WithRequired(e => e.TAB_IndicadoresNewDashboards)
                .HasForeignKey(e => e.CodIndicadoresNewDashboards)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_IndicadoresNewDashboardsUsuarios)
                .WithRequired(e => e.TAB_IndicadoresNewDashboards)
                .HasForeignKey(e => e.CodIndicadoresNewDashboards)
                .WillCascadeOnDelete(false);

            // This is the only optional link: CodIndicadoresNewDashboards is nullable in
            // TAB_FiltrosParametrosPersonalizados, so those rows can exist without a parent.
            this.HasMany(e => e.TAB_FiltrosParametrosPersonalizados)
                .WithOptional(e => e.TAB_IndicadoresNewDashboards)
                .HasForeignKey(e => e.CodIndicadoresNewDashboards)
                .WillCascadeOnDelete(false);

            // Every child uses the same foreign key name, so a child table added here must expose
            // CodIndicadoresNewDashboards, or the HasForeignKey lambda will not compile.
            this.HasMany(e => e.TAB_IndicadoresNewDashboardsOrdem)
                .WithRequired(e => e.TAB_IndicadoresNewDashboards)
                .HasForeignKey(e => e.CodIndicadoresNewDashboards)
                .WillCascadeOnDelete(false);
        }
    }
}
