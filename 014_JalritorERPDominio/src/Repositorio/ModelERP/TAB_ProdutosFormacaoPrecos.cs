/*
 * Holds the percentages used to form a product's price under one price type, optionally for a
 * company and a product, along with the user who set them.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProdutosFormacaoPrecos
	{
		public int Cod { get; set; }
		/// <summary>
		/// Each percentage is nullable, and null is distinct from zero, so any arithmetic on these
		/// values needs a default for the unfilled ones.
		/// </summary>
		public decimal? ICMS { get; set; }
		public decimal? PisCofins { get; set; }
		public decimal? Comissao { get; set; }
		public decimal? DespesasAdministrativas { get; set; }
		public decimal? Margem { get; set; }
		public int? CodEmpresas { get; set; }
		public int? CodUsuarios { get; set; }
		/// <summary>
		/// This is the only required key: a row always belongs to a price type, while the company,
		/// user and product may each be absent.
		/// </summary>
		public int CodProdutosPrecosTipos { get; set; }
		public int? CodProdutos { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual TAB_ProdutosPrecosTipos TAB_ProdutosPrecosTipos { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
}
