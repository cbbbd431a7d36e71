/*
 * Missing purchase item: an optional quantity, the required product and user keys, and an optional
 * company and grid type; the Produto part adds the description and the validation entry.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ComprasItensFaltantes
	{
		public int Cod { get; set; }
		public decimal? Quantidade { get; set; }
		public int? CodEmpresas { get; set; }
		public int CodUsuarios { get; set; }
		public int? CodProdutosGradeTipo { get; set; }
		public int CodProdutos { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual TAB_ProdutosGradeTipo TAB_ProdutosGradeTipo { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
}
