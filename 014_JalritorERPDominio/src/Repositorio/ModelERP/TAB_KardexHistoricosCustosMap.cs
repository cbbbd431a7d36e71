/*
 * Maps TAB_KardexHistoricosCustos to its table with Cod as key and gives every listed cost and tax
 * amount the same decimal(15, 4) storage. A new monetary property added to the entity gets no
 * explicit precision unless it is added here, so it would use Entity Framework's default decimal
 * precision.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_KardexHistoricosCustosMap : EntityTypeConfiguration<TAB_KardexHistoricosCustos>
    {
        public TAB_KardexHistoricosCustosMap()
        {
            ToTable("TAB_KardexHistoricosCustos");
            this.HasKey(s => s.Cod);
            // Precision 15, scale 4 leaves 11 integer digits, so 99999999999.9999 is the largest
            // amount the column can hold. A value written with more than four decimals is stored
            // at scale 4.
            this.Property(e => e.ValorUnitario).HasPrecision(15, 4);
            this.Property(e => e.ValorFrete).HasPrecision(15, 4);
            this.Property(e => e.ValorFreteCTE).HasPrecision(15, 4);
            this.Property(e => e.ValorIPI).HasPrecision(15, 4);
            this.Property(e => e.ValorDespesasAcessorias).HasPrecision(15, 4);
            this.Property(e => e.ValorSubstituicaoTributaria).HasPrecision(15, 4);
            this.Property(e => e.ValorSubstituicaoTributariaDiminuirCusto).HasPrecision(15, 4);
            this.Property(e => e.ValorFCPST).HasPrecision(15, 4);
            this.Property(e => e.ValorGuiaST).HasPrecision(15, 4);
            this.Property(e => e.ValorGuiaFCPST).HasPrecision(15, 4);
            this.Property(e => e.ValorDiferencialAliquota).HasPrecision(15, 4);
            this.Property(e => e.ValorDesconto).HasPrecision(15, 4);
            this.Property(e => e.ValorAbatimento).HasPrecision(15, 4);
            this.Property(e => e.ValorICM).HasPrecision(15, 4);
            this.Property(e => e.ValorPIS).HasPrecision(15, 4);
            this.Property(e => e.ValorCOFINS).HasPrecision(15, 4);
            this.Property(e => e.ValorCOFINSImportacao).HasPrecision(15, 4);
            this.Property(e => e.ValorDescontoProcessoImportacao).HasPrecision(15, 4);
            this.Property(e => e.OutrosValoresAdicionaisCompra).HasPrecision(15, 4);
            this.Property(e => e.ValorII).HasPrecision(15, 4);
        }
    }
}
