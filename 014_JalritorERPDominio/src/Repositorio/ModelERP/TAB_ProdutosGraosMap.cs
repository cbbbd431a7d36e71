/*
 * Maps grain products to TAB_ProdutosGraos with key Cod and gives both daily rates decimal(10,6).
 * Each rate therefore holds up to 9999.999999: four integer digits and six decimals, suited to
 * small daily values.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity;
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    using Evvavex.RegrasPromocoes;

    [TipoMapeamento(EntidadeRaiz = false)]
    internal class TAB_ProdutosGraosMap : EntityTypeConfiguration<TAB_ProdutosGraos>
    {
        public TAB_ProdutosGraosMap()
        {
            this.ToTable("TAB_ProdutosGraos");

            this.HasKey(s => s.Cod);

            this.Property(s => s.PercentualTaxaQuebraTecnicaDiariaPeso)
                .HasPrecision(10, 6);

            this.Property(s => s.ValorTaxaArmazenagemDiariaSC)
                .HasPrecision(10, 6);
        }
    }
}
