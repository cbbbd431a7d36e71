/*
 * Entity Framework 6 fluent configuration for TAB_PreVendaFormasPagamento that sets its table, Cod
 * key and money-typed Valor, and links it to advance-payment rows.
 */
#pragma warning disable CS1591

#region Imports

using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;


#endregion

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	internal class TAB_PreVendaFormasPagamentoMap : EntityTypeConfiguration<TAB_PreVendaFormasPagamento>
	{
		public TAB_PreVendaFormasPagamentoMap()
		{
			#region TableMapping

			ToTable("TAB_PreVendaFormasPagamento");

			#endregion

			#region PrimaryKeys

			HasKey(s => s.Cod);

			#endregion

			#region Mapping

			Property(e => e.Valor).HasPrecision(19, 4).HasColumnType("money");
			// WithOptional leaves CodPreVendaFormasPagamento nullable, so an advance-payment row
			// may exist without a payment form; cascade off means deleting a payment form will not
			// delete those rows.
			HasMany(e => e.TAB_FinanceiroAdiantamentosFormasPagamento).WithOptional(e => e.TAB_PreVendaFormasPagamento).HasForeignKey(e => e.CodPreVendaFormasPagamento).WillCascadeOnDelete(false);

			#endregion
		}
	}
}
