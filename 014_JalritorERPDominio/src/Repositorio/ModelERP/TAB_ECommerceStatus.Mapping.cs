/*
 * Maps the TAB_ECommerceStatus entity to the TAB_EcommerceStatus table with Cod as its primary
 * key, leaving every other column to Entity Framework conventions.
 */
using System.Data.Entity.ModelConfiguration;

// ReSharper disable RedundantUsingDirective
using System.Linq.Expressions;
// ReSharper restore RedundantUsingDirective

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    internal class TAB_EcommerceStatusMap : EntityTypeConfiguration<TAB_ECommerceStatus> {

        public TAB_EcommerceStatusMap() {

            // Table & Column Mappings
            this.ToTable("TAB_EcommerceStatus");
            this.HasKey(s => s.Cod);
        }
    }

}
