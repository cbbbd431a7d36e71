/*
 * Maps TAB_RotinasAutomaticasConciliadoraCartoes to the table of the same name in Entity Framework
 * 6, with Cod alone as the primary key column.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_RotinasAutomaticasConciliadoraCartoesMap : EntityTypeConfiguration<TAB_RotinasAutomaticasConciliadoraCartoes>
    {
        public TAB_RotinasAutomaticasConciliadoraCartoesMap()
        {
            ToTable("TAB_RotinasAutomaticasConciliadoraCartoes");
            HasKey(s => new { s.Cod });
            
            
        }
    }
}
