/*
 * Maps agrotoxico_TAB_TiposAplicacaoAgrotoxicos onto agrotoxico.TAB_TiposAplicacaoAgrotoxicos,
 * keyed by Cod. It ties two dependent collections, integrations and equipment, to each application
 * type. Both use a foreign key named CodTiposAplicacaoAgrotoxicos on their own entity.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    internal class agrotoxico_TAB_TiposAplicacaoAgrotoxicosMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<agrotoxico_TAB_TiposAplicacaoAgrotoxicos>
    {
        public agrotoxico_TAB_TiposAplicacaoAgrotoxicosMap()
        {
            this.ToTable("TAB_TiposAplicacaoAgrotoxicos", "agrotoxico");
            this.HasKey(s => s.Cod);

            // Each integration row must belong to exactly one application type. With cascade off,
            // these rows must be removed before their type can be deleted.
            this.HasMany(e => e.agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes).WithRequired(e => e.agrotoxico_TAB_TiposAplicacaoAgrotoxicos).HasForeignKey(e => e.CodTiposAplicacaoAgrotoxicos).WillCascadeOnDelete(false);
            // Equipment rows follow the same required rule with no cascade, so they also block
            // deleting a type that still has them.
            this.HasMany(e => e.Agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos).WithRequired(e => e.agrotoxico_TAB_TiposAplicacaoAgrotoxicos).HasForeignKey(e => e.CodTiposAplicacaoAgrotoxicos).WillCascadeOnDelete(false);
        }
    }
}
