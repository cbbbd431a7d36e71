/*
 * Binds TAB_ProdutosGradeTipoCodigosExterno to its same-named table; the anonymous key type holds
 * only Cod, so the primary key is that one column.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ProdutosGradeTipoCodigosExternoMap : EntityTypeConfiguration<TAB_ProdutosGradeTipoCodigosExterno>
    {
        public TAB_ProdutosGradeTipoCodigosExternoMap()
        {
            ToTable("TAB_ProdutosGradeTipoCodigosExterno");
            HasKey(s => new { s.Cod, });
        }
    }
}
