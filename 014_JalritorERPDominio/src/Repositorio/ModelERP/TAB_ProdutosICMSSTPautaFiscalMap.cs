/*
 * Maps the ICMS ST pauta fiscal entity to TAB_ProdutosICMSSTPautaFiscal with key Cod. It sets the
 * column types of the price fields and limits the state code.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity;
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    using Evvavex.RegrasPromocoes;

    [TipoMapeamento(EntidadeRaiz = false)]
    internal class TAB_ProdutosICMSSTPautaFiscalMap : EntityTypeConfiguration<TAB_ProdutosICMSSTPautaFiscal>
    {
        public TAB_ProdutosICMSSTPautaFiscalMap()
        {
           this.ToTable("TAB_ProdutosICMSSTPautaFiscal");

           this.HasKey(s => s.Cod);

            // The guideline price is stored as money, declared with precision 16 and 2 decimals.
            this.Property(x => x.PrecoPauta)
                 .HasPrecision(16, 2)
                 .HasColumnType("money");

            // UF holds at most two characters, as in SP.
            this.Property(x => x.UF)
                .HasMaxLength(2);

            this.Property(x => x.PercentualPrecoPauta)
                .HasPrecision(5, 2)
                .HasColumnType("money");

        }
    }
}
