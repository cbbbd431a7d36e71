/*
 * Entity Framework mapping that binds TAB_RotinasAutomaticasLog to the same-named table with Cod
 * as primary key, using conventions for everything else.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_RotinasAutomaticasLogMap : EntityTypeConfiguration<TAB_RotinasAutomaticasLog>
    {
        public TAB_RotinasAutomaticasLogMap()
        {
            ToTable("TAB_RotinasAutomaticasLog");
            HasKey(s => s.Cod);
        }
    }
}
