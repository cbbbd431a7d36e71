/*
 * Maps TAB_NiveisPremiacoes, with Cod as the key, as the required parent of TAB_Premiacoes rows.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_NiveisPremiacoesMap : EntityTypeConfiguration<TAB_NiveisPremiacoes>
    {
        public TAB_NiveisPremiacoesMap()
        {
            ToTable("TAB_NiveisPremiacoes");
            HasKey(s => s.Cod);

            // CodNiveisPremiacoes is non-nullable and cascade delete is off, so a
            // TAB_NiveisPremiacoes row that TAB_Premiacoes still uses cannot be deleted.
            HasMany(e => e.TAB_Premiacoes)
                .WithRequired(e => e.TAB_NiveisPremiacoes)
                .HasForeignKey(e => e.CodNiveisPremiacoes)
                .WillCascadeOnDelete(false);
        }

    }
}
