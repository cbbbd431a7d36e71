/*
 * Maps qion_Qion_Parceiro onto table Qion_Parceiro in schema qion for Entity Framework.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
    class qion_Qion_ParceiroMap : EntityTypeConfiguration<qion_Qion_Parceiro>
    {
        public qion_Qion_ParceiroMap()
        {
            this.ToTable("Qion_Parceiro", "qion");
            // Declared explicitly because IdParceiro fits no Entity Framework key naming
            // convention.
            this.HasKey(s => s.IdParceiro);
        }
    }
}
