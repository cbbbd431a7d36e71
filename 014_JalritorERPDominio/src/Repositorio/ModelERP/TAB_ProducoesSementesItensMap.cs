/*
 * Maps TAB_ProducoesSementesItens to its table, keyed by Cod, limits lot text and quantity
 * precision, and links each item to its stage rows and field rows.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProducoesSementesItensMap : EntityTypeConfiguration<TAB_ProducoesSementesItens>
    {
        public TAB_ProducoesSementesItensMap()
        {
            ToTable("TAB_ProducoesSementesItens");
            HasKey(s => s.Cod);
            // Lote is capped at 30 characters.
            Property(e => e.Lote).HasMaxLength(30);
            Property(e => e.Quantidade).HasPrecision(12, 3);
            
            // Stage rows may exist without an item, since this link is optional.
            HasMany(e => e.TAB_ProducoesSementesItensEtapas)
                        .WithOptional(e => e.TAB_ProducoesSementesItens)
                        .HasForeignKey(e => e.CodProducoesSementesItens)
                        .WillCascadeOnDelete(false);

            // Unlike the stage link, this one is required: every field row must name an item, and
            // the database will not delete field rows along with their item.
            HasMany(e => e.TAB_ProducoesSementesItensInscricoesCampos)
                        .WithRequired(e => e.TAB_ProducoesSementesItens)
                        .HasForeignKey(e => e.CodProducoesSementesItens)
                        .WillCascadeOnDelete(false);

        }
    }
}
