/*
 * Maps qion_Qion_LocalTipoLocal to table Qion_LocalTipoLocal in schema qion, with IdLocalTipoLocal
 * as primary key and other columns left to conventions.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
    internal class qion_Qion_LocalTipoLocalMap : EntityTypeConfiguration<qion_Qion_LocalTipoLocal>
    {
        public qion_Qion_LocalTipoLocalMap()
        {
            // Table
            ToTable("Qion_LocalTipoLocal", "qion");

            // Primary Key
            HasKey(k => k.IdLocalTipoLocal);
            
        }
    }
}
