/*
 * Maps qion_Qion_LocalEmail onto table Qion_LocalEmail in schema qion for Entity Framework.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
    class qion_Qion_LocalEmailMap : EntityTypeConfiguration<qion_Qion_LocalEmail>
    {
        public qion_Qion_LocalEmailMap()
        {
            this.ToTable("Qion_LocalEmail", "qion");
            // IdLocalEmail fits no Entity Framework key naming convention, so it is declared
            // explicitly.
            this.HasKey(s => s.IdLocalEmail);
        }
    }
}
