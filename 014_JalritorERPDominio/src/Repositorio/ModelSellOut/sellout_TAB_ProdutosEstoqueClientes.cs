/*
 * Entity of a customer's stock of one product: optional Quantidade and the required customer and
 * product keys, each with navigation; the ecommerce part adds DataCriacao.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelSellOut
{
	public partial class sellout_TAB_ProdutosEstoqueClientes
	{
		public int Cod { get; set; }
		public decimal? Quantidade { get; set; }
		public int CodClientes { get; set; }
		public int CodProdutos { get; set; }

		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Clientes TAB_Clientes { get; set; }
		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Produtos TAB_Produtos { get; set; }
	}
}
