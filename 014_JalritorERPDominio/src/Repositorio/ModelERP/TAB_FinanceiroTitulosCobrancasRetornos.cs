/*
 * Bank collection return record: non-nullable amounts (value, paid, received, title value,
 * interest, fine, discount, fee), the bank's codes as strings, a required bank and an optional
 * title that the return settles.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_FinanceiroTitulosCobrancasRetornos
	{
		public int Cod { get; set; }
		/// <summary>
		/// Valor and ValorTarifa, together with the bank, NossoNumero, Numero, both occurrence
		/// codes and TipoRetorno, are the fields compared when refusing a return already imported
		/// from another file.
		/// </summary>
		public decimal Valor { get; set; }
		public decimal ValorPago { get; set; }
		public decimal ValorRecebido { get; set; }
		public decimal ValorRecebidoTitulo { get; set; }
		public decimal ValorTitulo { get; set; }
		public decimal Juros { get; set; }
		public decimal Multa { get; set; }
		public decimal Desconto { get; set; }
		public decimal ValorTarifa { get; set; }
		public string Cliente { get; set; }
		public string OcorrenciaCodigoRetorno { get; set; }
		public string OcorrenciaCodigoMotivo { get; set; }
		public string Numero { get; set; }
		public string IDTransacaoPix { get; set; }
		public string TipoRetorno { get; set; }
		public string NossoNumero { get; set; }
		public int CodBancos { get; set; }
		public int? CodFinanceiroTitulos { get; set; }

		public virtual TAB_Bancos TAB_Bancos { get; set; }
		public virtual TAB_FinanceiroTitulos TAB_FinanceiroTitulos { get; set; }
	}
}
