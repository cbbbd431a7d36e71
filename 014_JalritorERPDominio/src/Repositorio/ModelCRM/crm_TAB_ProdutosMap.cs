/*
 * Maps products to crm.TAB_Produtos, keyed on Cod, and holds the principal side of several links:
 * contract rows that require a product, a parent/child self-reference, four content collections
 * tied to different product columns, and SLA rows. Cascade delete is off on every link.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_Produtos
internal class crm_TAB_ProdutosMap : EntityTypeConfiguration<crm_TAB_Produtos>
{
    public crm_TAB_ProdutosMap()
    {
        this.ToTable("TAB_Produtos", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);

        // Relationships
        this.HasMany(e => e.crm_TAB_ContratosProdutosCRM)
            .WithRequired(e => e.crm_TAB_Produtos)
            .HasForeignKey(e => e.CodProdutos)
            .WillCascadeOnDelete(false);

        // Self-reference: a product whose CodProdutoPai is null is a root. Children store their
        // parent's Cod, and a parent cannot be deleted while children still point to it.
        this.HasMany(e => e.TAB_Produtos_ProdutosFilhos)
            .WithOptional(e => e.TAB_Produtos_ProdutoPai)
            .HasForeignKey(e => e.CodProdutoPai)
            .WillCascadeOnDelete(false);

        // Separate navigation pairs over CodProdutos, CodProdutosItem, CodProdutosSubItem and
        // CodProdutosQuartoNivel keep the four links distinct; without this pairing EF could not
        // tell which foreign key belongs to which collection.
        this.HasMany(e => e.crm_TAB_BibliotecaConteudo_Produtos)
            .WithOptional(e => e.crm_TAB_Produtos)
            .HasForeignKey(e => e.CodProdutos)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.crm_TAB_BibliotecaConteudo_ProdutosItem)
            .WithOptional(e => e.crm_TAB_ProdutosItem)
            .HasForeignKey(e => e.CodProdutosItem)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.crm_TAB_BibliotecaConteudo_ProdutosSubItem)
            .WithOptional(e => e.crm_TAB_ProdutosSubItem)
            .HasForeignKey(e => e.CodProdutosSubItem)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.crm_TAB_BibliotecaConteudo_ProdutosQuartoNivel)
            .WithOptional(e => e.crm_TAB_ProdutosQuartoNivel)
            .HasForeignKey(e => e.CodProdutosQuartoNivel)
            .WillCascadeOnDelete(false);

        // SLA rows may have no product, since CodProdutos is optional here.
        this.HasMany(e => e.TAB_SLA)
            .WithOptional(e => e.TAB_Produtos)
            .HasForeignKey(e => e.CodProdutos)
            .WillCascadeOnDelete(false);
    }
}

}
