/*
 * Maps the e-commerce product entity to TAB_ProdutosECommerce with key Cod, caps its error text
 * and wires its three child collections. Catalogs and variants require a parent product, images
 * may exist without one, and no relation cascades deletes.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using Evvavex.RegrasPromocoes;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    [TipoMapeamento(EntidadeRaiz = false)]
    internal class TAB_ProdutosECommerceMap : EntityTypeConfiguration<TAB_ProdutosECommerce>
    {
        public TAB_ProdutosECommerceMap()
        {
            this.ToTable("TAB_ProdutosECommerce");
            this.HasKey(s => s.Cod);
            // The error text is limited to 1000 characters. EF6 checks this during save
            // validation, so longer messages have to be shortened before saving.
            this.Property(x=>x.ErroIntegracao).HasMaxLength(1000);
            this.HasMany(e => e.TAB_ProdutosECommerceCatalogos)
                .WithRequired(e => e.TAB_ProdutosECommerce)
                .HasForeignKey(e => e.CodProdutosECommerce)
                .WillCascadeOnDelete(false);
            // Images use an optional, nullable CodProdutosEcommerce. This lets an image row belong
            // only to TAB_ProdutosImagens, whose map declares the other link.
            this.HasMany(e => e.TAB_ProdutosEcommerceImagens)
                .WithOptional(e => e.TAB_ProdutosECommerce)
                .HasForeignKey(e => e.CodProdutosEcommerce)
                .WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_ProdutosECommerceVariantes)
                .WithRequired(e => e.TAB_ProdutosECommerce)
                .HasForeignKey(e => e.CodProdutosECommerce)
                .WillCascadeOnDelete(false);
        }
    }
}
