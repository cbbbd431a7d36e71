/*
 * Maps paf_TAB_EvidenciaAtributos to table TAB_EvidenciaAtributos in schema paf with Cod as
 * primary key; other columns follow Entity Framework conventions.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
    internal class paf_TAB_EvidenciaAtributosMap : EntityTypeConfiguration<paf_TAB_EvidenciaAtributos>
    {
        public paf_TAB_EvidenciaAtributosMap()
        {
            // Table
            ToTable("TAB_EvidenciaAtributos", "paf");

            // Primary Key
            HasKey(k => k.Cod);
            
        }
    }
}
