/*
 * Maps crm_TAB_ProjetosRequisitos onto crm.TAB_ProjetosRequisitos with Cod as key. It adds no
 * relationships or column types.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    internal class crm_TAB_ProjetosRequisitosMap : EntityTypeConfiguration<crm_TAB_ProjetosRequisitos>
    {
        public crm_TAB_ProjetosRequisitosMap()
        {

            this.ToTable("TAB_ProjetosRequisitos", "crm");
            // Cod is the identity EF uses to track and update each requirement row.
            this.HasKey(s => s.Cod);

        }
    }
}
