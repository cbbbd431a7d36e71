/*
 * Maps product brands to TAB_ProdutosMarcas with key Cod. Products and promotion rules both refer
 * to a brand through a nullable CodProdutosMarcas, and deleting a brand cascades to neither.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity;
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    using Evvavex.RegrasPromocoes;

    [TipoMapeamento(EntidadeRaiz = false)]
    internal class TAB_ProdutosMarcasMap : EntityTypeConfiguration<TAB_ProdutosMarcas>
    {
        public TAB_ProdutosMarcasMap()
        {
            this.ToTable("TAB_ProdutosMarcas");
            this.HasKey(s => s.Cod);
            // A product may have no brand, because its foreign key is optional.
            this.HasMany(e => e.TAB_Produtos)
                .WithOptional(e => e.TAB_ProdutosMarcas)
                .HasForeignKey(e => e.CodProdutosMarcas)
                .WillCascadeOnDelete(false);
            // Promotion rules may also omit a brand, since this foreign key is optional too.
            this.HasMany(e => e.TAB_RegrasPromocoes)
                .WithOptional(e => e.TAB_ProdutosMarcas)
                .HasForeignKey(e => e.CodProdutosMarcas)
                .WillCascadeOnDelete(false);
        }
    }


}
