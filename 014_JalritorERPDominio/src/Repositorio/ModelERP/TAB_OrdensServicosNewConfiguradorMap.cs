/*
 * Maps the TAB_OrdensServicosNewConfigurador entity to its same-named table for Entity Framework,
 * with Cod as primary key and every other property left to convention.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_OrdensServicosNewConfiguradorMap : EntityTypeConfiguration<TAB_OrdensServicosNewConfigurador>
    {
        public TAB_OrdensServicosNewConfiguradorMap()
        {
            // Table & Column Mappings
            ToTable("TAB_OrdensServicosNewConfigurador");

            //PK
            HasKey(s => s.Cod);




        }
    }
}
