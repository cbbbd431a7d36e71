/*
 * Maps TAB_ProducoesSementesItensEtapas to its table keyed by Cod; its two parent links are set
 * from the stage and item maps.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProducoesSementesItensEtapasMap : EntityTypeConfiguration<TAB_ProducoesSementesItensEtapas>
    {
        public TAB_ProducoesSementesItensEtapasMap()
        {
            ToTable("TAB_ProducoesSementesItensEtapas");
            HasKey(s => s.Cod);
            // Tipo holds at most one character.
            Property(e => e.Tipo).HasMaxLength(1);
            // Quantidade allows 12 digits with 3 decimals, up to 999999999.999.
            Property(e => e.Quantidade).HasPrecision(12, 3);

        }
    }
}
