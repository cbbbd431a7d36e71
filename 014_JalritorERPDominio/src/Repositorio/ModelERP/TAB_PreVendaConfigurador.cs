/*
 * Settings row for pre-sales: a stock-column formula and nullable flags for promotion rules,
 * automatic status passage and billing at gross value.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_PreVendaConfigurador
	{
		public int Cod { get; set; }
		public string FormulaColunaEstoque { get; set; }
		public bool? UtilizarRegrasPromocoesPreVenda { get; set; }
		public bool? UtilizaPassagemStatusAutomatica { get; set; }
		public bool? FaturarPeloValorBruto { get; set; }
	}
}
