/*
 * Maps TAB_ContratosGraosCPRCamposEspecificos to its same-named table with Cod as key, leaving
 * every other column and relationship to Entity Framework conventions.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    // TAB_ContratosGraosCPRCamposEspecificos
    internal class TAB_ContratosGraosCPRCamposEspecificosMap : EntityTypeConfiguration<TAB_ContratosGraosCPRCamposEspecificos>
    {
        public TAB_ContratosGraosCPRCamposEspecificosMap()
        {
            this.ToTable("TAB_ContratosGraosCPRCamposEspecificos");
            this.HasKey(s => s.Cod);
        }
    }
}
