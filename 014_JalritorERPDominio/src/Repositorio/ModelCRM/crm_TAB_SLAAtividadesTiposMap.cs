/*
 * Maps SLA activity-type rows onto crm.TAB_SLAAtividadesTipos with Cod as key, and fixes the
 * precision of Horas.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    internal class crm_TAB_SLAAtividadesTiposMap : EntityTypeConfiguration<crm_TAB_SLAAtividadesTipos>
    {
        public crm_TAB_SLAAtividadesTiposMap()
        {

            this.ToTable("TAB_SLAAtividadesTipos", "crm");
            this.HasKey(s => s.Cod);

            // decimal(4,2) holds at most 99.99 hours. A value of 100 overflows the column, and
            // 1.255 keeps only two decimals.
            this.Property(e => e.Horas)
                .HasPrecision(4, 2)
                .HasColumnType("decimal");

        }
    }
}
