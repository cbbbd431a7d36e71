/*
 * Maps TAB_ProdutosCategoriaFiscal to its table keyed by Cod and ties each category to three
 * required child sets: products, ICMS rules and PIS/COFINS rules.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProdutosCategoriaFiscalMap : EntityTypeConfiguration<TAB_ProdutosCategoriaFiscal>
    {
        public TAB_ProdutosCategoriaFiscalMap()
        {
            ToTable("TAB_ProdutosCategoriaFiscal");
            HasKey(s => s.Cod);
            
            // WithRequired makes CodProdutosCategoriaFiscal mandatory on each product, so a
            // product cannot be saved without a fiscal category.
            HasMany(e => e.TAB_Produtos)
                .WithRequired(e => e.TAB_ProdutosCategoriaFiscal)
                .HasForeignKey(e => e.CodProdutosCategoriaFiscal)
                .WillCascadeOnDelete(false);

            // All three links turn cascade off, so the database does not remove products or rules
            // when a category is deleted.
            HasMany(e => e.TAB_RegrasICMSProdutosCategoriaFiscal)
                .WithRequired(e => e.TAB_ProdutosCategoriaFiscal)
                .HasForeignKey(e => e.CodProdutosCategoriaFiscal)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_RegrasPisCofinsProdutosCategoriaFiscal)
                .WithRequired(e => e.TAB_ProdutosCategoriaFiscal)
                .HasForeignKey(e => e.CodProdutosCategoriaFiscal)
                .WillCascadeOnDelete(false); 
        }
    }
}
