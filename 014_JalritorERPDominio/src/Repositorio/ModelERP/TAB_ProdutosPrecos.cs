/*
 * A product's price and cost under one price type at one company. The product, company and price
 * type keys are all required, and the user is optional.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProdutosPrecos
	{
		public int Cod { get; set; }
		/// <summary>
		/// Nullable money fields: null means the value was not filled in, and code that sums or
		/// compares these values must handle that case.
		/// </summary>
		public decimal? Preco { get; set; }
		public decimal? Custo { get; set; }
		public decimal? ValorFreteEmbutido { get; set; }
		public decimal? PercentualDescontoMaximo { get; set; }
		public int CodEmpresas { get; set; }
		public int? CodUsuarios { get; set; }
		public int CodProdutosPrecosTipos { get; set; }
		public int CodProdutos { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual TAB_ProdutosPrecosTipos TAB_ProdutosPrecosTipos { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
}
