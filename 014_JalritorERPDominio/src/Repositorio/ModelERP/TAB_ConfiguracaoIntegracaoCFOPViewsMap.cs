/*
 * Configures Entity Framework 6 to read and write TAB_ConfiguracaoIntegracaoCFOPViews entities
 * from the table of the same name, identified by the single key column Cod.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ConfiguracaoIntegracaoCFOPViewsMap : EntityTypeConfiguration<TAB_ConfiguracaoIntegracaoCFOPViews>
    {
        public TAB_ConfiguracaoIntegracaoCFOPViewsMap()
        {
            ToTable("TAB_ConfiguracaoIntegracaoCFOPViews");
            HasKey(s => new { s.Cod });
            
            
        }
    }
}
