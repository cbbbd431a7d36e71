/*
 * Maps crm_TAB_ProjetosRecursos onto crm.TAB_ProjetosRecursos with Cod as its key. No
 * relationships or column types are set here.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    internal class crm_TAB_ProjetosRecursosMap : EntityTypeConfiguration<crm_TAB_ProjetosRecursos>
    {
        public crm_TAB_ProjetosRecursosMap()
        {

            this.ToTable("TAB_ProjetosRecursos", "crm");
            // EF tracks each loaded row by Cod, so two rows sharing a Cod would clash in one
            // context.
            this.HasKey(s => s.Cod);

        }
    }
}
