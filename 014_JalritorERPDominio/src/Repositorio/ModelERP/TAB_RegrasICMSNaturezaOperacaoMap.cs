/*
 * Maps TAB_RegrasICMSNaturezaOperacao to the table of the same name and makes Cod its primary key;
 * nothing else is configured.
 */
using System.Data.Entity.ModelConfiguration;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_RegrasICMSNaturezaOperacaoMap : EntityTypeConfiguration<TAB_RegrasICMSNaturezaOperacao>
    {
        public TAB_RegrasICMSNaturezaOperacaoMap()
        {
            ToTable("TAB_RegrasICMSNaturezaOperacao");
            HasKey(s => s.Cod);
        }
    }
}
