/*
 * ICMS ST and FCP ST withheld earlier on a product's purchase: the rates, calculation bases and
 * values from the purchase, plus an inventory base, optionally for a company.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProdutosICMSSTRetidoAnteriormente
	{
		public int Cod { get; set; }
		public decimal? PercentualAliquotaICMSSTRetidoCompra { get; set; }
		public decimal? ValorICMSRetidoCompra { get; set; }
		public decimal? ValorICMSSTRetidoCompra { get; set; }
		public decimal? ValorBaseCalculoICMSSTRetidoCompra { get; set; }
		public decimal? ValorBaseCalculoICMSSTInventario { get; set; }
		public decimal? ValorBaseCalculoFCPSTRetidoCompra { get; set; }
		public decimal? PercentualAliquotaFCPSTRetidoCompra { get; set; }
		public decimal? ValorFCPSTRetidoCompra { get; set; }
		public int? CodEmpresas { get; set; }
		/// <summary>
		/// Nullable key to the invoice item (the TAB_NotasItens navigation) that the withheld
		/// values belong to, so a row can exist without one.
		/// </summary>
		public int? CodNotasItensICMSSTRetidoCompra { get; set; }
		public int CodProdutos { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_NotasItens TAB_NotasItens { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }
	}
}
