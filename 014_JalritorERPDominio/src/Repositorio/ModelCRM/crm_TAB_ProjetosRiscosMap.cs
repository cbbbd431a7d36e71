/*
 * Maps crm_TAB_ProjetosRiscos onto crm.TAB_ProjetosRiscos with Cod as key. Its link to risk types
 * is set in that type's map.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    internal class crm_TAB_ProjetosRiscosMap : EntityTypeConfiguration<crm_TAB_ProjetosRiscos>
    {
        public crm_TAB_ProjetosRiscosMap()
        {

            this.ToTable("TAB_ProjetosRiscos", "crm");
            // Cod is the identity EF uses to track each risk row.
            this.HasKey(s => s.Cod);

        }
    }
}
