/*
 * Maps TAB_IndicadoresNewRepositorioMetas, with Cod as the key, as the parent of three child sets,
 * each pointing back through a CodIndicadoresNewRepositorioMetas column. Cascade delete is off for
 * all three, so a parent row can only be removed after its children are dealt with.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_IndicadoresNewRepositorioMetasMap : EntityTypeConfiguration<TAB_IndicadoresNewRepositorioMetas>
    {
        public TAB_IndicadoresNewRepositorioMetasMap()
        {
            ToTable("TAB_IndicadoresNewRepositorioMetas");
            HasKey(s => s.Cod);

            HasMany(e => e.TAB_IndicadoresNewRepositorioMetasValores)
                .WithRequired(e => e.TAB_IndicadoresNewRepositorioMetas)
                .HasForeignKey(e => e.CodIndicadoresNewRepositorioMetas)
                .WillCascadeOnDelete(false);

            // Unlike the other two links, this one is optional, so a TAB_IndicadoresNew row may
            // have a null CodIndicadoresNewRepositorioMetas.
            HasMany(e => e.TAB_IndicadoresNew)
                .WithOptional(e => e.TAB_IndicadoresNewRepositorioMetas)
                .HasForeignKey(e => e.CodIndicadoresNewRepositorioMetas)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_IndicadoresNewRepositorioMetasAgrupamentos)
                .WithRequired(e => e.TAB_IndicadoresNewRepositorioMetas)
                .HasForeignKey(e => e.CodIndicadoresNewRepositorioMetas)
                .WillCascadeOnDelete(false);
        }
    }
}
