/*
 * Maps product images to TAB_ProdutosImagens with key Cod. It links two child tables through
 * columns both named CodProdutosImagens, and neither link cascades deletes.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity;
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    using Evvavex.RegrasPromocoes;

    [TipoMapeamento(EntidadeRaiz = false)]
    internal class TAB_ProdutosImagensMap : EntityTypeConfiguration<TAB_ProdutosImagens>
    {
        public TAB_ProdutosImagensMap()
        {
            this.ToTable("TAB_ProdutosImagens");
            this.HasKey(s => s.Cod);
            // Rows of TAB_ProdutosEcommerceImagens may lack an image, since this link is optional.
            // The same rows also optionally point to an e-commerce product.
            this.HasMany(e => e.TAB_ProdutosEcommerceImagens)
                .WithOptional(e => e.TAB_ProdutosImagens)
                .HasForeignKey(e => e.CodProdutosImagens)
                .WillCascadeOnDelete(false);
            // TAB_ProdutosImagensECommerce rows, by contrast, require an image, so an image that
            // still has them cannot be deleted.
            this.HasMany(e => e.TAB_ProdutosImagensECommerce)
                .WithRequired(e => e.TAB_ProdutosImagens)
                .HasForeignKey(e => e.CodProdutosImagens)
                .WillCascadeOnDelete(false);
        }
    }


}
