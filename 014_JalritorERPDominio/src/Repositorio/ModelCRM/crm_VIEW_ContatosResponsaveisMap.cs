/*
 * Maps crm_VIEW_ContatosResponsaveis onto crm.VIEW_ContatosResponsaveis with Cod as key. EF
 * queries it as it would any table.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    internal class crm_VIEW_ContatosResponsaveisMap : EntityTypeConfiguration<crm_VIEW_ContatosResponsaveis>
    {
        public crm_VIEW_ContatosResponsaveisMap()
        {

            this.ToTable("VIEW_ContatosResponsaveis", "crm");
            // EF requires a key here, and rows sharing a Cod would be merged into one tracked
            // entity.
            this.HasKey(s => s.Cod);

        }
    }
}
