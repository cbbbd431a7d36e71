/*
 * Entity Framework mapping that binds TAB_TokenAPIQuerySQL to the same-named table with Cod as
 * primary key and no further configuration.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_TokenAPIQuerySQLMap : EntityTypeConfiguration<TAB_TokenAPIQuerySQL>
    {
        public TAB_TokenAPIQuerySQLMap()
        {
            ToTable("TAB_TokenAPIQuerySQL");
            HasKey(s => s.Cod);
        }
    }
}
