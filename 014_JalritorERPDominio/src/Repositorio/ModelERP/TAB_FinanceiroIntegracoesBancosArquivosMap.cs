/*
 * Maps TAB_FinanceiroIntegracoesBancosArquivos to the table of the same name, with Cod as the
 * primary key and conventions for the remaining columns.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_FinanceiroIntegracoesBancosArquivosMap : EntityTypeConfiguration<TAB_FinanceiroIntegracoesBancosArquivos>
    {
        public TAB_FinanceiroIntegracoesBancosArquivosMap()
        {
            this.ToTable("TAB_FinanceiroIntegracoesBancosArquivos");
            this.HasKey(s => s.Cod);
        }
    }
}
