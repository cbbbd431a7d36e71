/*
 * Maps the TAB_AlertasCriterios entity to its table in Entity Framework, with Cod as its single
 * primary key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_AlertasCriteriosMap : EntityTypeConfiguration<TAB_AlertasCriterios>
    {
        public TAB_AlertasCriteriosMap()
        {
            this.ToTable("TAB_AlertasCriterios");
            this.HasKey(s => s.Cod);

        }
    }
}
