/*
 * EF fluent mapping that binds TAB_ContratosGraosCamposEspecificos to the table of the same name,
 * with Cod as its key; every other property falls to EF's conventions.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ContratosGraosCamposEspecificosMap : EntityTypeConfiguration<TAB_ContratosGraosCamposEspecificos>
    {
        public TAB_ContratosGraosCamposEspecificosMap()
        {
            this.ToTable("TAB_ContratosGraosCamposEspecificos");
            this.HasKey(s => s.Cod);
        }
    }
}
