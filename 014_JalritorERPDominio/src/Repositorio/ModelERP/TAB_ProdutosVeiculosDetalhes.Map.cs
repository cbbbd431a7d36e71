/*
 * Maps TAB_ProdutosVeiculosDetalhes to its table, keyed on Cod, and fixes the column types and
 * widths of the vehicle detail fields.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProdutosVeiculosDetalhesMap : EntityTypeConfiguration<TAB_ProdutosVeiculosDetalhes>
    {
        public TAB_ProdutosVeiculosDetalhesMap()
        {
            this.ToTable("TAB_ProdutosVeiculosDetalhes");
            this.HasKey(s => s.Cod);

            // Precision 9,4 leaves five integer digits, so 99999.9999 is the largest value that
            // fits.
            Property(x => x.CapacidadeMaximaTracao).HasPrecision(9, 4).HasColumnType("decimal");
            // varchar stores these as non-Unicode text, and each HasMaxLength sets the column
            // width, here 17 characters.
            Property(x => x.Chassi).HasMaxLength(17).HasColumnType("varchar");
            Property(x => x.DescricaoCor).HasMaxLength(40).HasColumnType("varchar");
            Property(x => x.NumeroSerie).HasMaxLength(9).HasColumnType("varchar");
            Property(x => x.NumeroMotor).HasMaxLength(21).HasColumnType("varchar");
            Property(x => x.CondicaoVIN).HasMaxLength(1).HasColumnType("varchar");
            Property(x => x.CodigoMarcaModelo).HasMaxLength(6).HasColumnType("varchar");
        }
    }
}
