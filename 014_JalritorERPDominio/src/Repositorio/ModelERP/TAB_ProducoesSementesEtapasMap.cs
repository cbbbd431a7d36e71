/*
 * Maps TAB_ProducoesSementesEtapas to its table, keyed by Cod, with an optional one-to-many link
 * to item-stage rows.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProducoesSementesEtapasMap : EntityTypeConfiguration<TAB_ProducoesSementesEtapas>
    {
        public TAB_ProducoesSementesEtapasMap()
        {
            ToTable("TAB_ProducoesSementesEtapas");
            HasKey(s => s.Cod);

            // The same item-stage rows are also linked to TAB_ProducoesSementesItens; here they
            // hang off the stage by CodProducoesSementesEtapas, without cascade delete.
            HasMany(e => e.TAB_ProducoesSementesItensEtapas)
                        .WithOptional(e => e.TAB_ProducoesSementesEtapas)
                        .HasForeignKey(e => e.CodProducoesSementesEtapas)
                        .WillCascadeOnDelete(false);
        }
    }
}
