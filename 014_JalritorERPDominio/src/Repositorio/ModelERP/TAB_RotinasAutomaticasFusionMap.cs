/*
 * Maps TAB_RotinasAutomaticasFusion to the table of the same name for Entity Framework 6, using
 * Cod as the single-column key.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_RotinasAutomaticasFusionMap : EntityTypeConfiguration<TAB_RotinasAutomaticasFusion>
    {
        public TAB_RotinasAutomaticasFusionMap()
        {
            ToTable("TAB_RotinasAutomaticasFusion");
            HasKey(s => new { s.Cod });
            
            
        }
    }
}
