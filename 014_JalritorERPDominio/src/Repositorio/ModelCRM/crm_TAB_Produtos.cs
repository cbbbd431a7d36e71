/*
 * CRM product entity at the centre of several relationships: child ERP products, SLAs, contract
 * links and four library-content collections. The four crm_TAB_BibliotecaConteudo collections
 * share one element type but are separate navigations, so code has to pick the one for the
 * relationship it means.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_Produtos
	{
		public crm_TAB_Produtos()
		{
			// Each collection is created as its own empty HashSet, so adding to a new product
			// never meets a null reference.
			this.TAB_Produtos_ProdutosFilhos = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Produtos>();
			this.TAB_SLA = new HashSet<crm_TAB_SLA>();
			this.crm_TAB_BibliotecaConteudo_Produtos = new HashSet<crm_TAB_BibliotecaConteudo>();
			this.crm_TAB_BibliotecaConteudo_ProdutosItem = new HashSet<crm_TAB_BibliotecaConteudo>();
			this.crm_TAB_BibliotecaConteudo_ProdutosQuartoNivel = new HashSet<crm_TAB_BibliotecaConteudo>();
			this.crm_TAB_BibliotecaConteudo_ProdutosSubItem = new HashSet<crm_TAB_BibliotecaConteudo>();
			this.crm_TAB_ContratosProdutosCRM = new HashSet<crm_TAB_ContratosProdutosCRM>();
		}

		public int Cod { get; set; }

		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Produtos> TAB_Produtos_ProdutosFilhos { get; set; }
		public virtual ICollection<crm_TAB_SLA> TAB_SLA { get; set; }
		/// <summary>
		/// These four navigations share one element type; using the wrong one links content through
		/// a different relationship.
		/// </summary>
		public virtual ICollection<crm_TAB_BibliotecaConteudo> crm_TAB_BibliotecaConteudo_Produtos { get; set; }
		public virtual ICollection<crm_TAB_BibliotecaConteudo> crm_TAB_BibliotecaConteudo_ProdutosItem { get; set; }
		public virtual ICollection<crm_TAB_BibliotecaConteudo> crm_TAB_BibliotecaConteudo_ProdutosQuartoNivel { get; set; }
		public virtual ICollection<crm_TAB_BibliotecaConteudo> crm_TAB_BibliotecaConteudo_ProdutosSubItem { get; set; }
		public virtual ICollection<crm_TAB_ContratosProdutosCRM> crm_TAB_ContratosProdutosCRM { get; set; }
	}
}
