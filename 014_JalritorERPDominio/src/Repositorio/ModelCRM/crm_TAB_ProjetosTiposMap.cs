/*
 * Maps project types onto crm.TAB_ProjetosTipos, keyed by Cod, as the required principal for
 * projects.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    internal class crm_TAB_ProjetosTiposMap : EntityTypeConfiguration<crm_TAB_ProjetosTipos>
    {
        public crm_TAB_ProjetosTiposMap()
        {

            this.ToTable("TAB_ProjetosTipos", "crm");
            this.HasKey(s => s.Cod);

            // CodProjetosTipos is non-nullable on projects. With cascade off, deleting a type that
            // projects still reference is rejected.
            this.HasMany(e => e.crm_TAB_Projetos)
                    .WithRequired(e => e.crm_TAB_ProjetosTipos)
                    .HasForeignKey(e => e.CodProjetosTipos)
                    .WillCascadeOnDelete(false);

        }
    }
}
