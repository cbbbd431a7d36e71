/*
 * Bank payment return record with nullable paid and bill values, bar code, number and reason code,
 * a required bank and an optional title; bank, bar code, number, reason and both values are what
 * the duplicate check compares.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_FinanceiroTitulosPagamentosRetornos
	{
		public int Cod { get; set; }
		public decimal? ValorPago { get; set; }
		public decimal? ValorTitulo { get; set; }
		public string CodigoBarras { get; set; }
		public string Numero { get; set; }
		public string OcorrenciaCodigoMotivo { get; set; }
		public int CodBancos { get; set; }
		public int? CodFinanceiroTitulos { get; set; }

		public virtual TAB_Bancos TAB_Bancos { get; set; }
		public virtual TAB_FinanceiroTitulos TAB_FinanceiroTitulos { get; set; }
	}
}
