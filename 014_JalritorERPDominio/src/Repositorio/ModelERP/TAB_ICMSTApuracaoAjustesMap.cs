/*
 * Maps TAB_ICMSTApuracaoAjustes to its same-named table, keyed on Cod.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel.DataAnnotations.Schema;

    internal class TAB_ICMSTApuracaoAjustesMap : EntityTypeConfiguration<TAB_ICMSTApuracaoAjustes>
    {
        public TAB_ICMSTApuracaoAjustesMap()
        {
            this.ToTable("TAB_ICMSTApuracaoAjustes");
            this.HasKey(s => s.Cod);

            // ValorAjuste becomes decimal(15,2), with 13 digits before the point and 2 after, so
            // the largest value is 9999999999999.99.
            this.Property(e => e.ValorAjuste).HasPrecision(15, 2);
        }
    }
}
