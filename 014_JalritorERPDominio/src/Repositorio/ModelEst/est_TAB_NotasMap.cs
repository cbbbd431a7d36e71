/*
 * Maps est_TAB_Notas to table TAB_Notas in schema est with Cod as primary key; all other columns
 * follow conventions.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelEst
{
    internal class est_TAB_NotasMap : EntityTypeConfiguration<est_TAB_Notas>
    {
        public est_TAB_NotasMap()
        {
            // Table
            ToTable("TAB_Notas", "est");

            // Primary Key
            HasKey(k => k.Cod);
            
        }
    }
}
