/*
 * Configures how Entity Framework 6 maps the kardex entity: table TAB_Kardex keyed by Cod, fixed
 * decimal sizes for its quantity, stock and cost columns, and a required one-to-many link to its
 * cost history rows. EF runs this constructor while it builds the model, before any query or save.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity;
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    using Evvavex.RegrasPromocoes;

    [TipoMapeamento(EntidadeRaiz = false)]
    internal class TAB_KardexMap : EntityTypeConfiguration<TAB_Kardex>
    {
        public TAB_KardexMap()
        {
            this.ToTable("TAB_Kardex");
            this.HasKey(s => s.Cod);

            // Quantity and current stock use the SQL Server money type, which holds 19 digits with
            // 4 after the point.
            this.Property(e => e.QuantidadeNota)
               .HasPrecision(19, 4)
               .HasColumnType("money");

            this.Property(e => e.EstoqueAtual)
              .HasPrecision(19, 4)
              .HasColumnType("money");

            // Cost columns use decimal(20,8), which gives 12 integer digits and 8 decimals, finer
            // than the four-decimal quantities.
            this.Property(e => e.Custo)
                .HasPrecision(20, 8);

            this.Property(e => e.CustoMedio)
                .HasPrecision(20, 8);

            this.Property(e => e.CustoBaseAVista)
                .HasPrecision(20, 8);

            // Each history row must point to a kardex through its non-null CodKardex. With cascade
            // off, the database refuses to delete a kardex that still has history rows.
            HasMany(e => e.TAB_KardexHistoricosCustos)
                .WithRequired(e => e.TAB_Kardex)
                .HasForeignKey(e => e.CodKardex)
                .WillCascadeOnDelete(false);

        }
    }


}
