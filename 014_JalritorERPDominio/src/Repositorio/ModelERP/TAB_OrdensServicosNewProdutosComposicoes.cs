/*
 * Composition line of a service-order product, holding quantity, two sizes, and unit and total
 * values. Both the parent product line and the component product are required.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_OrdensServicosNewProdutosComposicoes
	{
		public int Cod { get; set; }
		public decimal? Quantidade { get; set; }
		public decimal? Tamanho1 { get; set; }
		public decimal? Tamanho2 { get; set; }
		public decimal? ValorUnitario { get; set; }
		/// <summary>
		/// Stored as given. Nothing here derives it from Quantidade and ValorUnitario.
		/// </summary>
		public decimal? ValorTotal { get; set; }
		public int CodOrdensServicosNewProdutos { get; set; }
		public int CodProdutos { get; set; }

		public virtual TAB_OrdensServicosNewProdutos TAB_OrdensServicosNewProdutos { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }
	}
}
