/*
 * Maps qion_Qion_LocalTelefone onto table Qion_LocalTelefone in schema qion for Entity Framework.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
    class qion_Qion_LocalTelefoneMap : EntityTypeConfiguration<qion_Qion_LocalTelefone>
    {
        public qion_Qion_LocalTelefoneMap()
        {
            this.ToTable("Qion_LocalTelefone", "qion");
            // IdLocalTelefone fits no Entity Framework key naming convention, hence the explicit
            // key.
            this.HasKey(s => s.IdLocalTelefone);
        }
    }
}
