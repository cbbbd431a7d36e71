/*
 * Entity row pairing a contract with a product, with both keys required. It carries optional
 * Quantidade and Valor, so any total over these rows must handle null amounts.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ContratosItensAtendidos
	{
		public int Cod { get; set; }
		public decimal? Quantidade { get; set; }
		public decimal? Valor { get; set; }
		public int CodContratos { get; set; }
		public int CodProdutos { get; set; }

		public virtual TAB_Contratos TAB_Contratos { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }
	}
}
