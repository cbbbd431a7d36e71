/*
 * Entity Framework mapping that points TAB_ConfiguracaoIntegracaoFornecedoresViews at its
 * same-named table and makes Cod the primary key. No relationships or column limits are configured
 * here.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ConfiguracaoIntegracaoFornecedoresViewsMap : EntityTypeConfiguration<TAB_ConfiguracaoIntegracaoFornecedoresViews>
    {
        public TAB_ConfiguracaoIntegracaoFornecedoresViewsMap()
        {
            ToTable("TAB_ConfiguracaoIntegracaoFornecedoresViews");
            HasKey(s => s.Cod);
        }
    }
}
