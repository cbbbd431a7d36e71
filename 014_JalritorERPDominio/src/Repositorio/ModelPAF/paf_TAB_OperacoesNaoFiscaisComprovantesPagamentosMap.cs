/*
 * Maps paf_TAB_OperacoesNaoFiscaisComprovantesPagamentos to its table in schema paf, with key Cod
 * and a narrower decimal for Valor.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
    internal class paf_TAB_OperacoesNaoFiscaisComprovantesPagamentosMap : EntityTypeConfiguration<paf_TAB_OperacoesNaoFiscaisComprovantesPagamentos>
    {
        public paf_TAB_OperacoesNaoFiscaisComprovantesPagamentosMap()
        {
            this.ToTable("TAB_OperacoesNaoFiscaisComprovantesPagamentos", "paf");
            this.HasKey(s => s.Cod);
            // Precision 9 with scale 2 leaves seven integer digits, so the largest storable Valor
            // is 9999999.99.
            this.Property(s => s.Valor)
                .HasPrecision(9, 2);
        }
    }
}
