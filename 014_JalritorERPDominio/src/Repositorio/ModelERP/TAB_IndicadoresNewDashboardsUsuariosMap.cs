/*
 * Maps TAB_IndicadoresNewDashboardsUsuarios to its same-named table with Cod as key, and
 * configures no other column or relationship.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel.DataAnnotations.Schema;

    internal class TAB_IndicadoresNewDashboardsUsuariosMap : EntityTypeConfiguration<TAB_IndicadoresNewDashboardsUsuarios>
    {
        public TAB_IndicadoresNewDashboardsUsuariosMap()
        {
            this.ToTable("TAB_IndicadoresNewDashboardsUsuarios");
            this.HasKey(s => s.Cod);

        }
    }
}
