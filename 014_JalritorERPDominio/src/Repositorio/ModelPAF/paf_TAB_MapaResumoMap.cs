/*
 * Maps paf_TAB_MapaResumo to table TAB_MapaResumo in schema paf, with key Cod. It gives fifteen
 * monetary columns the same decimal(18, 2) type and links each summary to its rate rows.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
    internal class paf_TAB_MapaResumoMap : EntityTypeConfiguration<paf_TAB_MapaResumo>
    {
        public paf_TAB_MapaResumoMap()
        {
            this.ToTable("TAB_MapaResumo", "paf");
            this.HasKey(s => s.Cod);
            // Every amount below shares precision 18 and scale 2, with a maximum of
            // 9999999999999999.99. A column left out of this list would fall back to the Entity
            // Framework default decimal mapping instead.
            this.Property(s => s.ValorAcrescimos)
                .HasPrecision(18, 2);
            this.Property(s => s.ValorCancelamentos)
                .HasPrecision(18, 2);
            this.Property(s => s.ValorDescontos)
                .HasPrecision(18, 2);
            this.Property(s => s.GTFinal)
                .HasPrecision(18, 2);
            this.Property(s => s.ValorIsentos)
                .HasPrecision(18, 2);
            this.Property(s => s.ValorAcrescimosISSQN)
                .HasPrecision(18, 2);
            this.Property(s => s.ValorCancelamentosISSQN)
                .HasPrecision(18, 2);
            this.Property(s => s.ValorDescontosISSQN)
                .HasPrecision(18, 2);
            this.Property(s => s.ValorIsentoISSQN)
                .HasPrecision(18, 2);
            this.Property(s => s.ValorNaoIncidenciaISSQN)
                .HasPrecision(18, 2);
            this.Property(s => s.ValorSubstituicaoTributariaISSQN)
                .HasPrecision(18, 2);
            this.Property(s => s.ValorNaoIncidencia)
                .HasPrecision(18, 2);
            this.Property(s => s.ValorOperacoesNaoFiscais)
                .HasPrecision(18, 2);
            this.Property(s => s.ValorSubstituicaoTributaria)
                .HasPrecision(18, 2);
            this.Property(s => s.VendaBrutaDia)
                .HasPrecision(18, 2);
            // Each rate row must belong to one summary through CodMapaResumo. Without cascade, a
            // summary that still has rate rows cannot be deleted until those rows are removed
            // first.
            this.HasMany(e => e.TAB_MapaResumoAliquotas)
                .WithRequired(e => e.TAB_MapaResumo)
                .HasForeignKey(e => e.CodMapaResumo)
                .WillCascadeOnDelete(false);
        }
    }
}
