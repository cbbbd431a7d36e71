/*
 * Maps paf_TAB_OperacoesNaoFiscais to table TAB_OperacoesNaoFiscais in schema paf, with key Cod.
 * Each payment receipt must point at one operation through CodOperacaoNaoFiscal, and deleting an
 * operation that still has receipts is rejected because there is no cascade.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
    internal class paf_TAB_OperacoesNaoFiscaisMap : EntityTypeConfiguration<paf_TAB_OperacoesNaoFiscais>
    {
        public paf_TAB_OperacoesNaoFiscaisMap()
        {
            this.ToTable("TAB_OperacoesNaoFiscais", "paf");
            this.HasKey(s => s.Cod);
            this.HasMany(e => e.TAB_OperacoesNaoFiscaisComprovantesPagamentos)
                .WithRequired(e => e.TAB_OperacoesNaoFiscais)
                .HasForeignKey(e => e.CodOperacaoNaoFiscal)
                .WillCascadeOnDelete(false);
        }
    }
}
