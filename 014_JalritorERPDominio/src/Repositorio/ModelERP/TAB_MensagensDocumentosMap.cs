/*
 * Maps TAB_MensagensDocumentos, with Cod as the key, as an optional parent of TAB_ProdutosICMS and
 * TAB_RegrasICMS rows, both linked by CodMensagensDocumentos.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_MensagensDocumentosMap : EntityTypeConfiguration<TAB_MensagensDocumentos>
    {
        public TAB_MensagensDocumentosMap()
        {
            ToTable("TAB_MensagensDocumentos");
            HasKey(s => s.Cod);

            // WithOptional leaves CodMensagensDocumentos nullable, so these rows may have no
            // linked message row. Because cascade delete is off, deleting a message row does not
            // delete them.
            HasMany(e => e.TAB_ProdutosICMS)
                .WithOptional(e => e.TAB_MensagensDocumentos)
                .HasForeignKey(e => e.CodMensagensDocumentos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_RegrasICMS)
                .WithOptional(e => e.TAB_MensagensDocumentos)
                .HasForeignKey(e => e.CodMensagensDocumentos)
                .WillCascadeOnDelete(false);
        }
    }
}
