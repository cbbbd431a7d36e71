/*
 * Maps TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros to its same-named table keyed by
 * Cod; the required link to its parent report routine is declared in the parent mapping.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametrosMap : EntityTypeConfiguration<TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros>
    {
        public TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametrosMap()
        {
            ToTable("TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros");
            HasKey(s => new { s.Cod });
            
            
        }
    }
}
