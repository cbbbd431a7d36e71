/*
 * Maps TAB_IndicadoresNewDashboardsTextos to its table with Cod as key. Its required link to
 * TAB_IndicadoresNewDashboards is declared in that entity's map.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_IndicadoresNewDashboardsTextosMap : EntityTypeConfiguration<TAB_IndicadoresNewDashboardsTextos>
    {
        public TAB_IndicadoresNewDashboardsTextosMap()
        {
            this.ToTable("TAB_IndicadoresNewDashboardsTextos");
            this.HasKey(s => s.Cod);
        }
    }
}
