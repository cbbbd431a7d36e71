/*
 * Maps TAB_ContratosGraosCPRFormas to its same-named table keyed on Cod; all other columns and
 * relationships follow Entity Framework conventions.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    // TAB_ContratosGraosCPRFormas
    internal class TAB_ContratosGraosCPRFormasMap : EntityTypeConfiguration<TAB_ContratosGraosCPRFormas>
    {
        public TAB_ContratosGraosCPRFormasMap()
        {
            this.ToTable("TAB_ContratosGraosCPRFormas");
            this.HasKey(s => s.Cod);
        }
    }
}
