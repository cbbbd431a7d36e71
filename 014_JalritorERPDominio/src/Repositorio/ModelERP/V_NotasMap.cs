/*
 * Maps the V_Notas view as an entity keyed by CodNotas and CodNotasItens. It types its weight,
 * quantity and cost columns as money and gives its two value columns a wider decimal.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class V_NotasMap : EntityTypeConfiguration<V_Notas>
    {
        public V_NotasMap()
        {
            ToTable("V_Notas");

            HasKey(s => new {s.CodNotas, s.CodNotasItens});

            Property(e => e.PesoLiquidoProduto).HasPrecision(19, 4).HasColumnType("money");
            Property(s => s.QuantidadeLiquida).HasPrecision(19, 4).HasColumnType("money");
            // Valor and ValorDevolucao use decimal(38,6), keeping six fractional digits instead of
            // the four that money allows.
            Property(s => s.Valor).HasPrecision(38, 6);
            Property(s => s.ValorDevolucao).HasPrecision(38, 6);
            Property(s => s.CustoMedio).HasPrecision(19, 4).HasColumnType("money");
            Property(s => s.CustoMedioDevolucao).HasPrecision(19, 4).HasColumnType("money");
        }
    }
}
