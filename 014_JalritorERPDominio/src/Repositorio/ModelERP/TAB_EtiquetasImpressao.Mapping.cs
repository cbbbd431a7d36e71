/*
 * Maps TAB_EtiquetasImpressao to the TAB_EtiquetasImpressao table with Cod as its primary key,
 * using convention defaults for every other column.
 */
using System.Data.Entity.ModelConfiguration;

// ReSharper disable RedundantUsingDirective
using System.Linq.Expressions;
// ReSharper restore RedundantUsingDirective

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    internal class TAB_EtiquetasImpressaoMap : EntityTypeConfiguration<TAB_EtiquetasImpressao> {

        public TAB_EtiquetasImpressaoMap() {

            // Table & Column Mappings
            this.ToTable("TAB_EtiquetasImpressao");
            this.HasKey(s => s.Cod);
        }

    }

}
