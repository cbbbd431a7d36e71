/*
 * Entity Framework mapping for price rules: sets the key, stores six percentages in money columns,
 * makes seven child tables reference a rule through CodProdutosPrecoRegras with cascade delete,
 * and links each rule to price types twice, once optionally and once as required. Deleting a rule
 * removes its category, company, product, group, brand, price type and similarity group rows at
 * the database.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ProdutosPrecosRegrasMap : EntityTypeConfiguration<TAB_ProdutosPrecosRegras>
    {
        public TAB_ProdutosPrecosRegrasMap()
        {

            //Nome da tabela
            this.ToTable("TAB_ProdutosPrecosRegras");

            //Chave primária.
            this.HasKey(s => s.Cod);

            // Each of the six percentages is set the same way: a money column with a 5,2 precision
            // facet.
            this.Property(e => e.PercentualICMS)
                .HasPrecision(5, 2)
                .HasColumnType("money");

            this.Property(e => e.PercentualComissao)
                .HasPrecision(5, 2)
                .HasColumnType("money");

            this.Property(e => e.PercentualDespesasAdministrativas)
                .HasPrecision(5, 2)
                .HasColumnType("money");

            this.Property(e => e.PercentualFrete)
                .HasPrecision(5, 2)
                .HasColumnType("money");

            this.Property(e => e.PercentualPisCofins)
                .HasPrecision(5, 2)
                .HasColumnType("money");

            this.Property(e => e.PercentualMargem)
                .HasPrecision(5, 2)
                .HasColumnType("money");

            // Required and cascading: every category row must name a rule, and deleting the rule
            // deletes its category rows too.
            this.HasMany(e => e.TAB_ProdutosPrecosRegrasCategorias)
                .WithRequired(e => e.TAB_ProdutosPrecosRegras)
                .HasForeignKey(e => e.CodProdutosPrecoRegras)
                .WillCascadeOnDelete(true);

            this.HasMany(e => e.TAB_ProdutosPrecosRegrasEmpresas)
                .WithRequired(e => e.TAB_ProdutosPrecosRegras)
                .HasForeignKey(e => e.CodProdutosPrecoRegras)
                .WillCascadeOnDelete(true);

            // The five links from here on repeat the same required, cascading pattern for their
            // child tables.
            this.HasMany(e => e.TAB_ProdutosPrecosRegrasProdutos)
                .WithRequired(e => e.TAB_ProdutosPrecosRegras)
                .HasForeignKey(e => e.CodProdutosPrecoRegras)
                .WillCascadeOnDelete(true);

            this.HasMany(e => e.TAB_ProdutosPrecosRegrasProdutosGrupos)
                .WithRequired(e => e.TAB_ProdutosPrecosRegras)
                .HasForeignKey(e => e.CodProdutosPrecoRegras)
                .WillCascadeOnDelete(true);

            this.HasMany(e => e.TAB_ProdutosPrecosRegrasProdutosMarcas)
                .WithRequired(e => e.TAB_ProdutosPrecosRegras)
                .HasForeignKey(e => e.CodProdutosPrecoRegras)
                .WillCascadeOnDelete(true);

            this.HasMany(e => e.TAB_ProdutosPrecosRegrasProdutosPrecosTipos)
                .WithRequired(e => e.TAB_ProdutosPrecosRegras)
                .HasForeignKey(e => e.CodProdutosPrecoRegras)
                .WillCascadeOnDelete(true);

            this.HasMany(e => e.TAB_ProdutosPrecosRegrasGrupoSimilaridade)
                .WithRequired(e => e.TAB_ProdutosPrecosRegras)
                .HasForeignKey(e => e.CodProdutosPrecoRegras)
                .WillCascadeOnDelete(true);

            // Optional price type: CodProdutosPrecosTipos may be null, and without cascade the
            // database refuses to delete a price type still used here.
            this.HasOptional(e => e.TAB_ProdutosPrecosTipos)
                .WithMany(e => e.TAB_ProdutosPrecosRegras)
                .HasForeignKey(e => e.CodProdutosPrecosTipos)
                .WillCascadeOnDelete(false);

            // Second link to price types, through CodProdutosPrecosTiposAtualizar and its own
            // navigation pair; it is required, so every rule must name one, and it does not
            // cascade either.
            this.HasRequired(e => e.TAB_ProdutosPrecosTiposAtualizar)
                .WithMany(e => e.TAB_ProdutosPrecosRegrasAtualizar)
                .HasForeignKey(e => e.CodProdutosPrecosTiposAtualizar)
                .WillCascadeOnDelete(false);
        }
    }
}
