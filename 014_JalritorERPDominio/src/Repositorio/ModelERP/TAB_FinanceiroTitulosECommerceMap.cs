/*
 * Maps TAB_FinanceiroTitulosECommerce to the table of the same name, keyed by Cod.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_FinanceiroTitulosECommerceMap : EntityTypeConfiguration<TAB_FinanceiroTitulosECommerce>
    {

        public TAB_FinanceiroTitulosECommerceMap()
        {
            ToTable("TAB_FinanceiroTitulosECommerce");

            HasKey(s => s.Cod);
            // Caps ErroIntegracao at 1000 characters; EF validation on save rejects longer text.
            Property(x => x.ErroIntegracao).HasMaxLength(1000);
        }
    }

}
