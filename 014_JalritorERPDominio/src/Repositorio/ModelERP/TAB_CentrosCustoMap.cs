/*
 * Maps TAB_CentrosCusto to its table through the Entity Framework 6 fluent API, with Cod as key
 * and eight dependent collections tied back through CodCentrosCusto. Five of these relationships
 * are required and three optional, and none cascades on delete.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    // TAB_CentrosCusto
    internal class TAB_CentrosCustoMap : EntityTypeConfiguration<TAB_CentrosCusto>
    {
        public TAB_CentrosCustoMap()
        {
            this.ToTable("TAB_CentrosCusto");
            this.HasKey(s => s.Cod);

            // WithRequired makes CodCentrosCusto non-nullable on the dependent, so every row must
            // name an existing Cod; with cascade off, deleting a TAB_CentrosCusto that still has
            // such rows is rejected instead of removing them.
            this.HasMany(e => e.TAB_CentrosCustoSubCentrosCusto)
                .WithRequired(e => e.TAB_CentrosCusto)
                .HasForeignKey(e => e.CodCentrosCusto)
                .WillCascadeOnDelete(false);

            // WithOptional allows a null CodCentrosCusto here and in the next two relationships,
            // but with cascade off the database neither deletes nor nulls rows that still point to
            // a parent being deleted.
            this.HasMany(e => e.TAB_ComexDespesas)
                .WithOptional(e => e.TAB_CentrosCusto)
                .HasForeignKey(e => e.CodCentrosCusto)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_Contratos_CentrosCusto)
                .WithOptional(e => e.TAB_CentrosCusto)
                .HasForeignKey(e => e.CodCentrosCusto)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_FinanceiroAdiantamentosConfiguracoes)
                .WithOptional(e => e.TAB_CentrosCusto)
                .HasForeignKey(e => e.CodCentrosCusto)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_NotasCentrosCusto)
                .WithRequired(e => e.TAB_CentrosCusto)
                .HasForeignKey(e => e.CodCentrosCusto)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_RequisicoesCompras)
                .WithRequired(e => e.TAB_CentrosCusto)
                .HasForeignKey(e => e.CodCentrosCusto)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ClientesVeiculos)
                .WithRequired(e => e.TAB_CentrosCusto)
                .HasForeignKey(e => e.CodCentrosCusto)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_CentrosCustoEmpresas)
                .WithRequired(e => e.TAB_CentrosCusto)
                .HasForeignKey(e => e.CodCentrosCusto)
                .WillCascadeOnDelete(false);
        }
    }
}
