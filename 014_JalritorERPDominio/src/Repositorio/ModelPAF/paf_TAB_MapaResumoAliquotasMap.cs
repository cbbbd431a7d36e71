/*
 * Maps paf_TAB_MapaResumoAliquotas to table TAB_MapaResumoAliquotas in schema paf, with key Cod,
 * and fixes its two decimal columns.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
    internal class paf_TAB_MapaResumoAliquotasMap : EntityTypeConfiguration<paf_TAB_MapaResumoAliquotas>
    {
        public paf_TAB_MapaResumoAliquotasMap()
        {
            this.ToTable("TAB_MapaResumoAliquotas", "paf");
            this.HasKey(s => s.Cod);
            // decimal(18, 2) keeps 16 integer digits and 2 decimals, so a rate such as 12.345
            // cannot be stored exactly.
            this.Property(s => s.AliquotaPercentual)
                .HasPrecision(18, 2);
            this.Property(s => s.ValorVendido)
                .HasPrecision(18, 2);
        }
    }
}
