/*
 * Maps production components to TAB_ProducoesComponentes for Entity Framework 6, keyed by Cod,
 * with wide decimal quantity and average cost columns and an optional link to component lots.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ProducoesComponentesMap : EntityTypeConfiguration<TAB_ProducoesComponentes>
    {
        public TAB_ProducoesComponentesMap()
        {
            ToTable(@"TAB_ProducoesComponentes");

            HasKey(s => s.Cod);
            // (23, 10) keeps ten decimals and thirteen integer digits, and CustoMedio (20, 8)
            // keeps eight decimals and twelve.
            Property(e => e.Quantidade).HasPrecision(23, 10);
            Property(e => e.CustoMedio).HasPrecision(20, 8);

            // The nullable foreign key lets lots exist without a component.
            this.HasMany(e => e.TAB_ProducoesComponentesLote)
                .WithOptional(e => e.TAB_ProducoesComponentes)
                .HasForeignKey(e => e.CodProducoesComponentes)
                .WillCascadeOnDelete(false);
        }
    }
}
