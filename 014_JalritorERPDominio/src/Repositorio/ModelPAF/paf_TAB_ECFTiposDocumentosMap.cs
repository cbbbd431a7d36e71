/*
 * Maps paf_TAB_ECFTiposDocumentos to table TAB_ECFTiposDocumentos in schema paf, with key Cod.
 * Every non-fiscal operation must point at one of these rows through CodECFTipoDocumento, and no
 * cascade on delete keeps referenced rows in place.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
    internal class paf_TAB_ECFTiposDocumentosMap : EntityTypeConfiguration<paf_TAB_ECFTiposDocumentos>
    {
        public paf_TAB_ECFTiposDocumentosMap()
        {
            this.ToTable("TAB_ECFTiposDocumentos", "paf");
            this.HasKey(s => s.Cod);
            this.HasMany(e => e.TAB_OperacoesNaoFiscais)
                .WithRequired(e => e.TAB_ECFTiposDocumentos)
                .HasForeignKey(e => e.CodECFTipoDocumento)
                .WillCascadeOnDelete(false);
        }
    }
}
