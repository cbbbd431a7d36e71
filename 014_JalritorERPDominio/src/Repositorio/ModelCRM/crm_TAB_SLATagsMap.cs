/*
 * Maps crm_TAB_SLATags onto crm.TAB_SLATags with Cod as key. Its required link to the SLA is set
 * in the SLA map.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    internal class crm_TAB_SLATagsMap : EntityTypeConfiguration<crm_TAB_SLATags>
    {
        public crm_TAB_SLATagsMap()
        {

            this.ToTable("TAB_SLATags", "crm");
            this.HasKey(s => s.Cod);

        }
    }
}
