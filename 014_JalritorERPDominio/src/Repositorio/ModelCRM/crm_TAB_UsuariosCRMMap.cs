/*
 * Maps crm_TAB_UsuariosCRM onto crm.TAB_UsuariosCRM with Cod as key and sets no relationships.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    internal class crm_TAB_UsuariosCRMMap : EntityTypeConfiguration<crm_TAB_UsuariosCRM>
    {
        public crm_TAB_UsuariosCRMMap()
        {

            this.ToTable("TAB_UsuariosCRM", "crm");
            // EF identifies and tracks each CRM user row by Cod.
            this.HasKey(s => s.Cod);

        }
    }
}
