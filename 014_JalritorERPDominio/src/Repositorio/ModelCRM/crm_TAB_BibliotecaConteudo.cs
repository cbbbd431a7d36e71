/*
 * A content library item: title and text, an optional video and cover kept as Dropbox URLs and
 * paths, a required category and status, and an optional client, subcategory and up to four
 * product levels. Besides attachments, comments, interactions and activity links, it has two
 * relation collections: one for the relations the item owns and one where it is the related item.
 * The four product keys all point to crm_TAB_Produtos, each through its own navigation, so EF
 * keeps them as separate relationships.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_BibliotecaConteudo
	{
		/// <summary>
		/// All six collections start empty, so a new item can take attachments, comments and
		/// relations without null checks.
		/// </summary>
		public crm_TAB_BibliotecaConteudo()
		{
			this.crm_TAB_AtividadesBibliotecaConteudo = new HashSet<crm_TAB_AtividadesBibliotecaConteudo>();
			this.crm_TAB_BibliotecaConteudoAnexos = new HashSet<crm_TAB_BibliotecaConteudoAnexos>();
			this.crm_TAB_BibliotecaConteudoComentarios = new HashSet<crm_TAB_BibliotecaConteudoComentarios>();
			this.crm_TAB_BibliotecaConteudoRelacionadas = new HashSet<crm_TAB_BibliotecaConteudoRelacionadas>();
			this.crm_TAB_BibliotecaConteudoRelacionadas_Relacao = new HashSet<crm_TAB_BibliotecaConteudoRelacionadas>();
			this.crm_TAB_BibliotecaInteracoes = new HashSet<crm_TAB_BibliotecaInteracoes>();
		}

		public int Cod { get; set; }
		public int? CodClientes { get; set; }
		/// <summary>
		/// Category and status are non-nullable, so every item must reference both before it can be
		/// saved.
		/// </summary>
		public int CodBibliotecaConteudoCategorias { get; set; }
		public int CodBibliotecaConteudoStatus { get; set; }
		/// <summary>
		/// Each product level is nullable; an item can reference a product, item, sub-item and
		/// fourth level independently.
		/// </summary>
		public int? CodProdutos { get; set; }
		public int? CodProdutosItem { get; set; }
		public int? CodProdutosSubItem { get; set; }
		public int? CodProdutosQuartoNivel { get; set; }
		public int? CodBibliotecaConteudoSubCategorias { get; set; }
		public string Titulo { get; set; }
		/// <summary>
		/// Nullable, so an item without a video can leave it unset.
		/// </summary>
		public int? TempoTotalVideo { get; set; }
		/// <summary>
		/// Video and cover are each stored twice, as a Dropbox URL and as a Dropbox path, and the
		/// two are set independently.
		/// </summary>
		public string UrlVideoDropbox { get; set; }
		public string CaminhoVideoDropbox { get; set; }
		public string UrlCapaVideoDropbox { get; set; }
		public string CaminhoCapaVideoDropbox { get; set; }
		public string Texto { get; set; }

		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Clientes TAB_Clientes { get; set; }
		public virtual crm_TAB_BibliotecaConteudoCategorias crm_TAB_BibliotecaConteudoCategorias { get; set; }
		public virtual crm_TAB_BibliotecaConteudoStatus crm_TAB_BibliotecaConteudoStatus { get; set; }
		public virtual crm_TAB_BibliotecaConteudoSubCategorias crm_TAB_BibliotecaConteudoSubCategorias { get; set; }
		public virtual crm_TAB_Produtos crm_TAB_Produtos { get; set; }
		public virtual crm_TAB_Produtos crm_TAB_ProdutosItem { get; set; }
		public virtual crm_TAB_Produtos crm_TAB_ProdutosQuartoNivel { get; set; }
		public virtual crm_TAB_Produtos crm_TAB_ProdutosSubItem { get; set; }
		public virtual ICollection<crm_TAB_AtividadesBibliotecaConteudo> crm_TAB_AtividadesBibliotecaConteudo { get; set; }
		public virtual ICollection<crm_TAB_BibliotecaConteudoAnexos> crm_TAB_BibliotecaConteudoAnexos { get; set; }
		public virtual ICollection<crm_TAB_BibliotecaConteudoComentarios> crm_TAB_BibliotecaConteudoComentarios { get; set; }
		/// <summary>
		/// Relations this item owns through CodBibliotecaConteudo.
		/// </summary>
		public virtual ICollection<crm_TAB_BibliotecaConteudoRelacionadas> crm_TAB_BibliotecaConteudoRelacionadas { get; set; }
		/// <summary>
		/// Relations in which this item is the crm_TAB_BibliotecaConteudo_Relacionada side.
		/// </summary>
		public virtual ICollection<crm_TAB_BibliotecaConteudoRelacionadas> crm_TAB_BibliotecaConteudoRelacionadas_Relacao { get; set; }
		public virtual ICollection<crm_TAB_BibliotecaInteracoes> crm_TAB_BibliotecaInteracoes { get; set; }
	}
}
