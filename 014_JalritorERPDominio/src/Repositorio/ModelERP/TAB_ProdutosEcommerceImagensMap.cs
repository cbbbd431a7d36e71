/*
 * Maps e-commerce product images to TAB_ProdutosEcommerceImagens with key Cod. Both of its
 * optional parent links are configured in TAB_ProdutosECommerceMap and TAB_ProdutosImagensMap, not
 * here.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity;
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    using Evvavex.RegrasPromocoes;

    [TipoMapeamento(EntidadeRaiz = false)]
    internal class TAB_ProdutosEcommerceImagensMap : EntityTypeConfiguration<TAB_ProdutosEcommerceImagens>
    {
        public TAB_ProdutosEcommerceImagensMap()
        {
            this.ToTable("TAB_ProdutosEcommerceImagens");

            this.HasKey(s => s.Cod);
        }
    }


}
