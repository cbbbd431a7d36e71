/*
 * Maps TAB_ProdutosECommerceGradeTipo to its table of the same name with Cod as primary key; other
 * columns follow conventions.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProdutosECommerceGradeTipoMap : EntityTypeConfiguration<TAB_ProdutosECommerceGradeTipo>
    {
        public TAB_ProdutosECommerceGradeTipoMap()
        {
            ToTable("TAB_ProdutosECommerceGradeTipo");
            HasKey(s => s.Cod);
        }
    }
}
