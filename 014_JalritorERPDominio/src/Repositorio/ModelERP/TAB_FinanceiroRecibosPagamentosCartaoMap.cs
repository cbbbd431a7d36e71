/*
 * Maps TAB_FinanceiroRecibosPagamentosCartao to the table of the same name, keyed by Cod.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_FinanceiroRecibosPagamentosCartaoMap : EntityTypeConfiguration<TAB_FinanceiroRecibosPagamentosCartao>
    {

        public TAB_FinanceiroRecibosPagamentosCartaoMap()
        {
            ToTable("TAB_FinanceiroRecibosPagamentosCartao");

            HasKey(s => s.Cod);
            // Valor becomes decimal(19,4) instead of EF's decimal(18,2) default, so four decimal
            // places such as 10.1234 are kept.
            Property(x => x.Valor).HasPrecision(19, 4);
        }
    }

}
