/*
 * A product's fiscal price list for ICMS ST in one state (UF), held as a price, a percentage, or
 * both, since each is nullable.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProdutosICMSSTPautaFiscal
	{
		public int Cod { get; set; }
		public decimal? PrecoPauta { get; set; }
		public string UF { get; set; }
		public decimal? PercentualPrecoPauta { get; set; }
		public int CodProdutos { get; set; }

		public virtual TAB_Produtos TAB_Produtos { get; set; }
	}
}
