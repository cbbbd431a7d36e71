/*
 * Maps paf_TAB_ECFModelos to table TAB_ECFModelos in schema paf, with key Cod. Each model owns
 * many versions through the required CodECFModelos column, and deleting a model that versions
 * still reference is rejected.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
    internal class paf_TAB_ECFModelosMap : EntityTypeConfiguration<paf_TAB_ECFModelos>
    {
        public paf_TAB_ECFModelosMap()
        {
            this.ToTable("TAB_ECFModelos", "paf");
            this.HasKey(s => s.Cod);
            this.HasMany(e => e.TAB_ECFVersoes)
                .WithRequired(e => e.TAB_ECFModelos)
                .HasForeignKey(e => e.CodECFModelos)
                .WillCascadeOnDelete(false);
        }
    }
}
