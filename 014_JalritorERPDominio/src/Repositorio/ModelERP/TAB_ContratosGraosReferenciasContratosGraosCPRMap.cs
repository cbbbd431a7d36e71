/*
 * Binds the TAB_ContratosGraosReferenciasContratosGraosCPR entity to its identically named table
 * for Entity Framework 6; the anonymous type in HasKey holds only Cod, so the key is one column.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ContratosGraosReferenciasContratosGraosCPRMap : EntityTypeConfiguration<TAB_ContratosGraosReferenciasContratosGraosCPR>
    {
        public TAB_ContratosGraosReferenciasContratosGraosCPRMap()
        {
            ToTable("TAB_ContratosGraosReferenciasContratosGraosCPR");
            HasKey(s => new { s.Cod });
            
            
        }
    }
}
