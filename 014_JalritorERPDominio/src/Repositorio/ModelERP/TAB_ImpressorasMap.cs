/*
 * Maps TAB_Impressoras, with Cod as the key, as the required parent of
 * TAB_GerenciadoresComunicacaoWebImpressoras rows linked through CodImpressoras.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ImpressorasMap : EntityTypeConfiguration<TAB_Impressoras>
    {
        public TAB_ImpressorasMap()
        {
            ToTable("TAB_Impressoras");
            HasKey(s => s.Cod);

            // Cascade delete is off, so a TAB_Impressoras row that these rows still reference
            // cannot be deleted.
            HasMany(e => e.TAB_GerenciadoresComunicacaoWebImpressoras)
                .WithRequired(e => e.TAB_Impressoras)
                .HasForeignKey(e => e.CodImpressoras)
                .WillCascadeOnDelete(false);
        }

    }
}
