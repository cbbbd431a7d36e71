/*
 * Maps TAB_RegrasICMSNCM to the table of the same name for Entity Framework 6, keyed by the single
 * column Cod.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_RegrasICMSNCMMap : EntityTypeConfiguration<TAB_RegrasICMSNCM>
    {
        public TAB_RegrasICMSNCMMap()
        {
            ToTable("TAB_RegrasICMSNCM");
            HasKey(s => new { s.Cod });
            
            
        }
    }
}
