/*
 * Entity Framework mapping that binds TAB_ProducaoStatus to the same-named table with Cod as
 * primary key and no further configuration.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ProducaoStatusMap : EntityTypeConfiguration<TAB_ProducaoStatus>
    {
        public TAB_ProducaoStatusMap()
        {
            ToTable("TAB_ProducaoStatus");
            HasKey(s => s.Cod);
        }
    }
}
