/*
 * Maps TAB_EtiquetasLayoutsConfiguracoes keyed by Cod and gives all six of its mapped decimal
 * properties the same decimal(5,2) precision. The relationship to TAB_EtiquetasLayouts is
 * configured from the principal side.
 */
using System.Data.Entity.ModelConfiguration;

// ReSharper disable RedundantUsingDirective
using System.Linq.Expressions;
// ReSharper restore RedundantUsingDirective

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    internal class TAB_EtiquetasLayoutsConfiguracoesMap : EntityTypeConfiguration<TAB_EtiquetasLayoutsConfiguracoes> {

        public TAB_EtiquetasLayoutsConfiguracoesMap() {

            // Table & Column Mappings
            this.ToTable("TAB_EtiquetasLayoutsConfiguracoes");
            this.HasKey(s => s.Cod);

            // Properties
            this.Property(e => e.PosicaoVertical).HasPrecision(5, 2);
            this.Property(e => e.PosicaoHorizontal).HasPrecision(5, 2);
            // Each of these columns stores values from -999.99 to 999.99 with two decimal places.
            // A value that needs a fourth integer digit, such as 1200.5, does not fit.
            this.Property(e => e.ImagemAltura).HasPrecision(5, 2);
            this.Property(e => e.ImagemLargura).HasPrecision(5, 2);
            this.Property(e => e.LinhaAltura).HasPrecision(5, 2);
            this.Property(e => e.LinhaLargura).HasPrecision(5, 2);
        }
    }

}
