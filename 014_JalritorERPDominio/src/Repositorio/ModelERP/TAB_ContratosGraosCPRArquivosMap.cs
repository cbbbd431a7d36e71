/*
 * Maps TAB_ContratosGraosCPRArquivos to the table of the same name; Cod is its primary key and the
 * rest follows convention.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ContratosGraosCPRArquivosMap : EntityTypeConfiguration<TAB_ContratosGraosCPRArquivos>
    {
        public TAB_ContratosGraosCPRArquivosMap()
        {
            this.ToTable("TAB_ContratosGraosCPRArquivos");
            this.HasKey(s => s.Cod);
        }
    }

}
