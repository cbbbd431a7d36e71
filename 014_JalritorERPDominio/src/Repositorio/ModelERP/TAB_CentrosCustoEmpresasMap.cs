/*
 * Configures TAB_CentrosCustoEmpresas for Entity Framework: the table name is set explicitly and
 * Cod is the single-column primary key.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{    
    internal class TAB_CentrosCustoEmpresasMap : EntityTypeConfiguration<TAB_CentrosCustoEmpresas>
    {
        public TAB_CentrosCustoEmpresasMap()
        {
            // table / schema mapping
            this.ToTable("TAB_CentrosCustoEmpresas");
            this.HasKey(s => s.Cod);
        }
    }
}
