/*
 * Maps card brands to TAB_BandeirasCartao with key Cod and declares four optional one-to-many
 * links. Each link goes through a CodBandeirasCartao column on the dependent table: e-commerce
 * payment forms, financial titles, advance payment forms and card payment receipts.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    internal class TAB_BandeirasCartaoMap : EntityTypeConfiguration<TAB_BandeirasCartao>
    {
        public TAB_BandeirasCartaoMap()
        {
            this.ToTable("TAB_BandeirasCartao");
            // Primary Key
            this.HasKey(s => s.Cod);
            // Relationships
            this.HasMany(t => t.TAB_EcommerceFormasPagamento)
                .WithOptional(t => t.TAB_BandeirasCartao)
                .HasForeignKey(t => t.CodBandeirasCartao)
                .WillCascadeOnDelete(false);
            // Every link here uses WithOptional, so the foreign key may be null and a title need
            // not have a card brand; cascade delete stays off in each.
            this.HasMany(t => t.TAB_FinanceiroTitulos)
                .WithOptional(t => t.TAB_BandeirasCartao)
                .HasForeignKey(t => t.CodBandeirasCartao)
                .WillCascadeOnDelete(false);
            this.HasMany(t => t.TAB_FinanceiroAdiantamentosFormasPagamento)
                .WithOptional(t => t.TAB_BandeirasCartao)
                .HasForeignKey(t => t.CodBandeirasCartao)
                .WillCascadeOnDelete(false);
            this.HasMany(t => t.TAB_FinanceiroRecibosPagamentosCartao)
                .WithOptional(t => t.TAB_BandeirasCartao)
                .HasForeignKey(t => t.CodBandeirasCartao)
                .WillCascadeOnDelete(false);
        }
    }
}
