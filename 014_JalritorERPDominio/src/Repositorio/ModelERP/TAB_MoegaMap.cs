/*
 * Maps TAB_Moega to its table, with Cod as the key, and leaves everything else to Entity Framework
 * conventions.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_MoegaMap : EntityTypeConfiguration<TAB_Moega>
    {
        public TAB_MoegaMap() {
            ToTable("TAB_Moega");
            HasKey(s => s.Cod);
        }
    }
}
