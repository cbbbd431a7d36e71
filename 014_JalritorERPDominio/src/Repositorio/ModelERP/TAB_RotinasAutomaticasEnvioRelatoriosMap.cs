/*
 * Maps TAB_RotinasAutomaticasEnvioRelatorios to its table, keyed by Cod, and links each routine to
 * its filter parameters.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_RotinasAutomaticasEnvioRelatoriosMap : EntityTypeConfiguration<TAB_RotinasAutomaticasEnvioRelatorios>
    {
        public TAB_RotinasAutomaticasEnvioRelatoriosMap()
        {
            ToTable("TAB_RotinasAutomaticasEnvioRelatorios");
            HasKey(s => new { s.Cod });
            
            
            // Each parameter must name its routine through CodRotinasAutomaticasEnvioRelatorios;
            // cascade is off, so a routine's parameters must be deleted before the routine.
            HasMany<TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros>(e => e.TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros).WithRequired(e => e.TAB_RotinasAutomaticasEnvioRelatorios).HasForeignKey(e => e.CodRotinasAutomaticasEnvioRelatorios).WillCascadeOnDelete(false);
        }
    }
}
