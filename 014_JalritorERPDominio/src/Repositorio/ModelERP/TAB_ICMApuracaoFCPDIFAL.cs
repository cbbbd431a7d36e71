/*
 * Holds one company's assessment figures in two parallel sets, the Difal-suffixed and the
 * FCP-suffixed values, each with nine nullable amounts running from the previous credit balance to
 * the credit carried forward.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ICMApuracaoFCPDIFAL
	{
		public int Cod { get; set; }
		/// <summary>
		/// Every amount is nullable, so an unfilled value is stored as null rather than 0.
		/// </summary>
		public decimal? ValorSaldoCredorAnteriorDifal { get; set; }
		public decimal? ValorTotalDebitosDifal { get; set; }
		public decimal? ValorOutrosDebitosDifal { get; set; }
		public decimal? ValorTotalCreditosDifal { get; set; }
		public decimal? ValorOutrosCreditosDifal { get; set; }
		public decimal? ValorSaldoDevedorAntesDeducoesDifal { get; set; }
		public decimal? ValorDeducoesDifal { get; set; }
		public decimal? ValorRecolherDifal { get; set; }
		public decimal? ValorSaldoCredorTransportarDifal { get; set; }
		public decimal? ValorSaldoCredorAnteriorFCP { get; set; }
		public decimal? ValorTotalDebitosFCP { get; set; }
		public decimal? ValorOutrosDebitosFCP { get; set; }
		public decimal? ValorTotalCreditosFCP { get; set; }
		public decimal? ValorOutrosCreditosFCP { get; set; }
		public decimal? ValorSaldoDevedorAntesDeducoesFCP { get; set; }
		public decimal? ValorRecolherFCP { get; set; }
		public decimal? ValorDeducoesFCP { get; set; }
		public decimal? ValorSaldoCredorTransportarFCP { get; set; }
		/// <summary>
		/// Non-nullable, so every row belongs to one company.
		/// </summary>
		public int CodEmpresas { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }
	}
}
