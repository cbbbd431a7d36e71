/*
 * Maps the TAB_FinanceiroOcorrencias entity to the table of the same name, with Cod as its key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_FinanceiroOcorrenciasMap : EntityTypeConfiguration<TAB_FinanceiroOcorrencias>
    {
        public TAB_FinanceiroOcorrenciasMap()
        {
            ToTable("TAB_FinanceiroOcorrencias");
            this.HasKey(s => s.Cod);
        }
    }
}
