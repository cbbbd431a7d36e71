/*
 * Maps paf_TAB_Evidencia to table TAB_Evidencia in schema paf, keyed on Cod, and leaves every
 * other property to conventions.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
    internal class paf_TAB_EvidenciaMap : EntityTypeConfiguration<paf_TAB_Evidencia>
    {
        public paf_TAB_EvidenciaMap()
        {
            // Table
            ToTable("TAB_Evidencia", "paf");

            // Primary Key
            HasKey(k => k.Cod);
            
        }
    }
}
