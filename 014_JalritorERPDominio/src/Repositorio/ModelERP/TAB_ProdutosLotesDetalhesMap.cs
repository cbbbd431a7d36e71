/*
 * Maps the lot detail entity to TAB_ProdutosLotesDetalhes with key Cod and fixes the database
 * types of its percentage, weight and vigor columns. Six of these columns share one small decimal
 * size. The two weight columns use money.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity;
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    using Evvavex.RegrasPromocoes;

    [TipoMapeamento(EntidadeRaiz = false)]
    internal class TAB_ProdutosLotesDetalhesMap : EntityTypeConfiguration<TAB_ProdutosLotesDetalhes>
    {
        public TAB_ProdutosLotesDetalhesMap()
        {
            this.ToTable("TAB_ProdutosLotesDetalhes");

            this.HasKey(s => s.Cod);

            // Percentages use decimal(6,2): four integer digits and two decimals, so 9999.99 is
            // the largest value.
            this.Property(x => x.PercentualSementesPuras)
                .HasPrecision(6, 2)
                .HasColumnType("decimal");

            this.Property(x => x.PercentualGerminacao)
                .HasPrecision(6, 2)
                .HasColumnType("decimal");

            this.Property(x => x.PercentualGerminacaoExtra)
                .HasPrecision(6, 2)
                .HasColumnType("decimal");

            this.Property(x => x.PercentualSementesDuras)
                .HasPrecision(6, 2)
                .HasColumnType("decimal");

            // The thousand-seed weight and vigor use the same decimal(6,2) size as the
            // percentages, unlike the gross and net weights below.
            this.Property(x => x.PesoMilSementes)
                .HasPrecision(6, 2)
                .HasColumnType("decimal");


            this.Property(x => x.Vigor)
                .HasPrecision(6, 2)
                .HasColumnType("decimal");

            // Gross and net weights use money, which holds 19 digits with 4 decimals.
            this.Property(e => e.PesoBruto)
            .HasPrecision(19, 4)
            .HasColumnType("money");

            this.Property(e => e.PesoLiquido)
            .HasPrecision(19, 4)
            .HasColumnType("money");

        }
    }
}
