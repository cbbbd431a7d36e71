/*
 * Maps qion_Qion_Local to table Qion_Local in schema qion with IdLocal as primary key; nothing
 * else is configured.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
    internal class qion_Qion_LocalMap : EntityTypeConfiguration<qion_Qion_Local>
    {
        public qion_Qion_LocalMap()
        {
            // Table
            ToTable("Qion_Local", "qion");

            // Primary Key
            HasKey(k => k.IdLocal);
            
        }
    }
}
