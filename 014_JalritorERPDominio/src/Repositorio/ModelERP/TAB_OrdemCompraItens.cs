/*
 * Purchase order item with a required product, an optional order key and quantity, and a set of
 * external prices that starts empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_OrdemCompraItens
	{
		public TAB_OrdemCompraItens()
		{
			this.TAB_OrdemCompraPrecosExterno = new HashSet<TAB_OrdemCompraPrecosExterno>();
		}

		public int Cod { get; set; }
		public decimal? Quantidade { get; set; }
		/// <summary>
		/// Nullable, so an item can exist without an order. A null Quantidade is unknown rather
		/// than zero in arithmetic.
		/// </summary>
		public int? CodOrdemCompra { get; set; }
		public int CodProdutos { get; set; }

		public virtual TAB_OrdemCompra TAB_OrdemCompra { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual ICollection<TAB_OrdemCompraPrecosExterno> TAB_OrdemCompraPrecosExterno { get; set; }
	}
}
