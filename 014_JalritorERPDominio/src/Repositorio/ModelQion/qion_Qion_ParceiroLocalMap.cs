/*
 * Maps qion_Qion_ParceiroLocal to table Qion_ParceiroLocal in schema qion; IdParceiroLocal is the
 * primary key and the remaining properties follow conventions.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
    internal class qion_Qion_ParceiroLocalMap : EntityTypeConfiguration<qion_Qion_ParceiroLocal>
    {
        public qion_Qion_ParceiroLocalMap()
        {
            // Table
            ToTable("Qion_ParceiroLocal", "qion");

            // Primary Key
            HasKey(k => k.IdParceiroLocal);
            
        }
    }
}
