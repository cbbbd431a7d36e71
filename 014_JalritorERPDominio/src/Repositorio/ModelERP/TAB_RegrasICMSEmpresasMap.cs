/*
 * Maps TAB_RegrasICMSEmpresas to the table of the same name and makes Cod its primary key; nothing
 * else is configured.
 */
using System.Data.Entity.ModelConfiguration;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_RegrasICMSEmpresasMap : EntityTypeConfiguration<TAB_RegrasICMSEmpresas>
    {
        public TAB_RegrasICMSEmpresasMap()
        {
            ToTable("TAB_RegrasICMSEmpresas");
            HasKey(s => s.Cod);
        }
    }
}
