/*
 * Entity for a production: quantity, company, status, product and formulation, with its component,
 * lot and order-item rows.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Producoes
	{
		/// <summary>
		/// The three child collections start empty, so components, lots and order items can be
		/// added before the production is saved.
		/// </summary>
		public TAB_Producoes()
		{
			this.TAB_ProducoesComponentes = new HashSet<TAB_ProducoesComponentes>();
			this.TAB_ProducoesLote = new HashSet<TAB_ProducoesLote>();
			this.TAB_ProducoesPedidosItens = new HashSet<TAB_ProducoesPedidosItens>();
		}

		public int Cod { get; set; }
		public decimal? Quantidade { get; set; }
		public int? CodEmpresas { get; set; }
		public int? CodProdutosFormulacoes { get; set; }
		/// <summary>
		/// All keys here are nullable, so the entity can hold a production with no status, product
		/// or formulation set yet.
		/// </summary>
		public int? CodProducoesStatus { get; set; }
		public int? CodProdutos { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_ProducoesStatus TAB_ProducoesStatus { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual TAB_ProdutosFormulacoes TAB_ProdutosFormulacoes { get; set; }
		public virtual ICollection<TAB_ProducoesComponentes> TAB_ProducoesComponentes { get; set; }
		public virtual ICollection<TAB_ProducoesLote> TAB_ProducoesLote { get; set; }
		public virtual ICollection<TAB_ProducoesPedidosItens> TAB_ProducoesPedidosItens { get; set; }
	}
}
