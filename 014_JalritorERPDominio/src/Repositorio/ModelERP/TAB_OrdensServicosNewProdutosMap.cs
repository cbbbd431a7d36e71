/*
 * Configures how Entity Framework maps TAB_OrdensServicosNewProdutos: the table name, Cod as key,
 * column types for its decimal fields and three required one-to-many links. Six properties go to
 * money columns. PrecoTabela and ValorDescontoUnitarioRegraPromocao go to plain decimal columns of
 * different precision. Each row in the three child collections must point to a parent through
 * CodOrdensServicosNewProdutos.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_OrdensServicosNewProdutosMap : EntityTypeConfiguration<TAB_OrdensServicosNewProdutos>
    {
        public TAB_OrdensServicosNewProdutosMap()
        {
            // Table & Column Mappings
            ToTable("TAB_OrdensServicosNewProdutos");

            //PK
            HasKey(s => s.Cod);



            //atributios de dinhei com precisão

            this.Property(e => e.Quantidade)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.ValorUnidade)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.ValorTotal)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.PercentualDesconto)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.ValorOrcado)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.ValorCusto)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            // Without HasColumnType this becomes decimal(19,4): 19 digits in all with 4 after the
            // point, so up to 15 before it.
            this.Property(e => e.PrecoTabela)
               .HasPrecision(19, 4);

            // decimal(15,4) leaves 11 digits before the point, so the largest value it holds is
            // 99999999999.9999.
            this.Property(e => e.ValorDescontoUnitarioRegraPromocao)
                .HasPrecision(15, 4);




            // WithRequired makes the child's foreign key non-null. With cascade off, deleting a
            // parent that still has children fails on the foreign key, so the children must be
            // removed first.
            HasMany(e => e.TAB_OrdensServicosNewProdutosEntregas)
                   .WithRequired(e => e.TAB_OrdensServicosNewProdutos)
                   .HasForeignKey(e => e.CodOrdensServicosNewProdutos)
                   .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_OrdensServicosNewProdutosComponentes)
                    .WithRequired(e => e.TAB_OrdensServicosNewProdutos)
                    .HasForeignKey(e => e.CodOrdensServicosNewProdutos)
                    .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_OrdensServicosNewProdutosComposicoes)
                    .WithRequired(e => e.TAB_OrdensServicosNewProdutos)
                    .HasForeignKey(e => e.CodOrdensServicosNewProdutos)
                    .WillCascadeOnDelete(false);
        }
    }
}
