/*
 * Maps TAB_ComexProcessosFinanceiroPagamentosRecebimentos rows for Entity Framework 6 with key
 * Cod. A TAB_FinanceiroTitulos row may point to one of these rows or to none, and deleting one
 * never cascades to the linked titles.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    
    internal class TAB_ComexProcessosFinanceiroPagamentosRecebimentosMap : EntityTypeConfiguration<TAB_ComexProcessosFinanceiroPagamentosRecebimentos>
    {
        public TAB_ComexProcessosFinanceiroPagamentosRecebimentosMap()
        {
			this.ToTable("TAB_ComexProcessosFinanceiroPagamentosRecebimentos");
			this.HasKey<int>(s => s.Cod);

			// Properties
			this.Property(e => e.Valor).HasPrecision(13, 2);
			// Taxa keeps four decimal places while Valor and ValorRS keep two, so a rate such as
			// 5.1234 fits but amounts are held to the cent.
			this.Property(e => e.Taxa).HasPrecision(15, 4);
			this.Property(e => e.ValorRS).HasPrecision(13, 2);

			// Relationships
			this.HasMany<TAB_FinanceiroTitulos>(e => e.TAB_FinanceiroTitulos)
				.WithOptional(e => e.TAB_ComexProcessosFinanceiroPagamentosRecebimentos)
				.HasForeignKey(e => e.CodComexProcessosFinanceiroPagamentosRecebimentos)
				.WillCascadeOnDelete(false);

        }
    }
}
