/*
 * Records one supplier of a product, where the supplier is a TAB_Clientes row; both the product
 * and the supplier keys are required.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProdutosFornecedores
	{
		public int Cod { get; set; }
		public int CodClientes { get; set; }
		/// <summary>
		/// Nullable, unlike the client and product keys, so a row may carry no user.
		/// </summary>
		public int? CodUsuarios { get; set; }
		public int CodProdutos { get; set; }

		public virtual TAB_Clientes TAB_Clientes { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
}
