/*
 * Entity Framework 6 fluent configuration for TAB_PreVendaItens that sets its table and Cod key
 * and fixes the precision of each amount, rate and tax column. Amounts use money, tax rates use
 * two decimals and tax values use fifteen-digit decimals. It also links each item to
 * delivery-schedule and lot rows, with cascade delete off.
 */
#pragma warning disable CS1591

#region Imports

using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;


#endregion

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	internal class TAB_PreVendaItensMap : EntityTypeConfiguration<TAB_PreVendaItens>
	{
		public TAB_PreVendaItensMap()
		{
			#region TableMapping

			ToTable("TAB_PreVendaItens");

			#endregion

			#region PrimaryKeys

			HasKey(s => s.Cod);

			#endregion

			#region Mapping

			Property(e => e.Quantidade).HasPrecision(19, 4).HasColumnType("money");
			Property(e => e.Preco).HasPrecision(19, 4).HasColumnType("money");
			Property(e => e.Total).HasPrecision(19, 4).HasColumnType("money");

			// DescontoPercentual is stored as money although it is a percentage, so it keeps four
			// decimal places like the value columns.
			Property(s => s.DescontoPercentual).HasPrecision(19, 4).HasColumnType("money");
			Property(s => s.DescontoValor).HasPrecision(19, 4).HasColumnType("money");
			Property(s => s.AcrescimoValor).HasPrecision(19, 4).HasColumnType("money");

			// Precision 5,2 holds rates from -999.99 to 999.99; a rate such as 18 is stored as
			// 18.00.
			Property(e => e.AliquotaICMS).HasPrecision(5, 2);
			// Precision 15,2 gives thirteen integer digits and two decimals, so tax bases and
			// values are kept to the cent.
			Property(e => e.ValorBaseCalculoICMS).HasPrecision(15, 2);
			Property(e => e.ValorICMS).HasPrecision(15, 2);

			Property(e => e.AliquotaICMSST).HasPrecision(5, 2);
			Property(e => e.ValorBaseCalculoICMST).HasPrecision(15, 2);
			Property(e => e.ValorICMSST).HasPrecision(15, 2);

			Property(e => e.AliquotaICMSFCPST).HasPrecision(5, 2);
			Property(e => e.ValorBaseCalculoICMSFCPST).HasPrecision(15, 2);
			Property(e => e.ValorICMSFCPST).HasPrecision(15, 2);

			// Precision 7,4 gives three integer digits and four decimals, so MVA ranges up to
			// 999.9999.
			Property(e => e.MVA).HasPrecision(7, 4);

			Property(e => e.AliquotaIPI).HasPrecision(5, 2);
			Property(e => e.ValorBaseCalculoIPI).HasPrecision(15, 2);
			Property(e => e.ValorIPI).HasPrecision(15, 2);

			// ValorDescontoUnitarioRegraPromocao uses 15,4, keeping four decimals where the ICMS
			// and IPI values keep two.
			Property(e => e.ValorDescontoUnitarioRegraPromocao).HasPrecision(15, 4);

			// Delivery-schedule items require a pre-sale item through CodPreVendaItens and must be
			// removed first, since cascade delete is off.
			HasMany(e => e.TAB_AgendamentoEntregaItens).WithRequired(e => e.TAB_PreVendaItens).HasForeignKey(e => e.CodPreVendaItens).WillCascadeOnDelete(false);
			// Lots link optionally, so CodPreVendaItens in TAB_PreVendaItensLote may be null.
			HasMany(e => e.TAB_PreVendaItensLote).WithOptional(e => e.TAB_PreVendaItens).HasForeignKey(e => e.CodPreVendaItens).WillCascadeOnDelete(false);

			#endregion
		}
	}
}
