/*
 * Maps TAB_FinanceiroAdiantamentos to its table with Cod as its key, and declares its single
 * one-to-many link to payment-form rows.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_FinanceiroAdiantamentosMap : EntityTypeConfiguration<TAB_FinanceiroAdiantamentos>
    {
        public TAB_FinanceiroAdiantamentosMap()
        {
            ToTable("TAB_FinanceiroAdiantamentos");
            HasKey(s => s.Cod);

            // Each payment-form row must carry a non-null CodFinanceiroAdiantamentos. Cascade is
            // off, so an entry that still has such rows cannot be deleted.
            HasMany(e => e.TAB_FinanceiroAdiantamentosFormasPagamento)
                .WithRequired(e => e.TAB_FinanceiroAdiantamentos)
                .HasForeignKey(e => e.CodFinanceiroAdiantamentos)
                .WillCascadeOnDelete(false);
        }
    }
}
