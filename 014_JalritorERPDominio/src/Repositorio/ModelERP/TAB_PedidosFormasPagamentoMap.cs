/*
 * Configures TAB_PedidosFormasPagamento keyed on lowercase cod, with no ToTable call, so its table
 * name comes from Entity Framework conventions. It sets four-decimal precision on the boleto
 * amounts and valor, and links optional TAB_FinanceiroAdiantamentosFormasPagamento rows through
 * CodPedidosFormasPagamento without cascade delete.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{

    #region TAB_PedidosFormasPagamentoMap

    internal class TAB_PedidosFormasPagamentoMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_PedidosFormasPagamento>
    {
        public TAB_PedidosFormasPagamentoMap()
        {
            // Primary Key
            this.HasKey(s => s.cod);
            

            
            // Precision 19 with scale 4 leaves fifteen whole digits; the same limits apply to
            // BoletoJuros, BoletoMulta, BoletoTaxa and valor.
            this.Property(s => s.BoletoAbatimento).HasPrecision(19, 4);

            this.Property(s => s.BoletoJuros).HasPrecision(19, 4);

            this.Property(s => s.BoletoMulta).HasPrecision(19, 4);

            this.Property(s => s.BoletoTaxa).HasPrecision(19, 4);

            this.Property(s => s.valor).HasPrecision(19, 4);


            // Relationship


            this.HasMany(e => e.TAB_FinanceiroAdiantamentosFormasPagamento).WithOptional(e => e.TAB_PedidosFormasPagamento).HasForeignKey(e => e.CodPedidosFormasPagamento).WillCascadeOnDelete(false);



        }
    }

    #endregion

}
