/*
 * Maps TAB_ProdutosGradeTipo to its table keyed by Cod and declares six one-to-many relationships
 * from it, each through a CodProdutosGradeTipo foreign key on the child table. None cascades on
 * delete, so the database rejects deleting a grade type that child rows still reference until
 * those rows are removed or, for optional links, their key is cleared.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_ProdutosGradeTipoMap : EntityTypeConfiguration<TAB_ProdutosGradeTipo>
    {
        public TAB_ProdutosGradeTipoMap()
        {
            ToTable("TAB_ProdutosGradeTipo");
            HasKey(s => s.Cod);

            //Relacoes

            HasMany(e => e.TAB_ProdutosCodigoBarra)
                .WithOptional(e => e.TAB_ProdutosGradeTipo)
                .HasForeignKey(e => e.CodProdutosGradeTipo)
                .WillCascadeOnDelete(false);

            // WithRequired makes the child's CodProdutosGradeTipo non-nullable, so every row in
            // this set must point to an existing grade type; the WithOptional links allow null
            // instead.
            HasMany(e => e.TAB_ProdutosECommerceGradeTipo)
                .WithRequired(e => e.TAB_ProdutosGradeTipo)
                .HasForeignKey(e => e.CodProdutosGradeTipo)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_ProdutosECommerceVariantes)
                .WithOptional(e => e.TAB_ProdutosGradeTipo)
                .HasForeignKey(e => e.CodProdutosGradeTipo)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_ProdutosEcommerceAnunciosVariantes)
                .WithRequired(e => e.TAB_ProdutosGradeTipo)
                .HasForeignKey(e => e.CodProdutosGradeTipo)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_ProdutosGradeTipoCodigosExterno)
                .WithRequired(e => e.TAB_ProdutosGradeTipo)
                .HasForeignKey(e => e.CodProdutosGradeTipo)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_ComprasItensFaltantes)
                .WithOptional(e => e.TAB_ProdutosGradeTipo)
                .HasForeignKey(e => e.CodProdutosGradeTipo)
                .WillCascadeOnDelete(false);
        }
    }
}
