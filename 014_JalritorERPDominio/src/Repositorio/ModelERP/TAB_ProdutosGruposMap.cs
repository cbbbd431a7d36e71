/*
 * Maps TAB_ProdutosGrupos to its table keyed by Cod. It sets the SQL type of its two percentage
 * columns. It also declares one-to-many links to cultures, e-commerce categories, approval groups,
 * products, document-sending rules, promotion rules and its own child groups. None of these links
 * cascades on delete, so children must be removed or detached before a group can be deleted.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_ProdutosGruposMap : EntityTypeConfiguration<TAB_ProdutosGrupos>
    {
        public TAB_ProdutosGruposMap()
        {
            ToTable("TAB_ProdutosGrupos");
            HasKey(s => s.Cod);

            // Percentages are stored in the money type, 19 digits with 4 after the point, so they
            // hold at most four decimal places.
            Property(e => e.PercentualDescontoMaximo)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            Property(e => e.PercentualCorrecaoPrecos)
                .HasPrecision(19, 4)
                .HasColumnType("money");


            // Only the cultures link is required: a culture-group row cannot exist without a
            // product group, while the other child tables may leave CodProdutosGrupos null.
            HasMany(e => e.TAB_CulturasGrupos)
                .WithRequired(e => e.TAB_ProdutosGrupos)
                .HasForeignKey(e => e.CodProdutosGrupos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_EcommerceCategorias)
                .WithOptional(e => e.TAB_ProdutosGrupos)
                .HasForeignKey(e => e.CodProdutosGrupos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_GruposAprovacoes)
                .WithOptional(e => e.TAB_ProdutosGrupos)
                .HasForeignKey(e => e.CodProdutosGrupos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_Produtos)
                .WithOptional(e => e.TAB_ProdutosGrupos)
                .HasForeignKey(e => e.CodProdutosGrupos)
                .WillCascadeOnDelete(false);

            // Self-reference: CodGrupoPai points to a parent group and may be null for top-level
            // groups, so groups form a tree.
            HasMany(e => e.TAB_ProdutosGrupos_GruposFilhos)
                .WithOptional(e => e.TAB_ProdutosGrupos_GrupoPai)
                .HasForeignKey(e => e.CodGrupoPai)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_RegrasEnvioDocumentosProdutosGrupos)
                .WithOptional(e => e.TAB_ProdutosGrupos)
                .HasForeignKey(e => e.CodProdutosGrupos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_RegrasPromocoes)
                .WithOptional(e => e.TAB_ProdutosGrupos)
                .HasForeignKey(e => e.CodProdutosGrupos)
                .WillCascadeOnDelete(false);
        }
    }
}
