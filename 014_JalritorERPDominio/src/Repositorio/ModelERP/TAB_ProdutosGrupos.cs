/*
 * A product group in a tree. Each group may name a parent through CodGrupoPai and lists its
 * children in TAB_ProdutosGrupos_GruposFilhos. The group also carries a maximum discount and a
 * price correction percentage, a default delivery scheduling type, and the products, store
 * categories, approval groups, document rules and promotion rules that refer to it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProdutosGrupos
	{
		public TAB_ProdutosGrupos()
		{
			this.TAB_CulturasGrupos = new HashSet<TAB_CulturasGrupos>();
			this.TAB_EcommerceCategorias = new HashSet<TAB_EcommerceCategorias>();
			this.TAB_GruposAprovacoes = new HashSet<TAB_GruposAprovacoes>();
			this.TAB_Produtos = new HashSet<TAB_Produtos>();
			this.TAB_ProdutosGrupos_GruposFilhos = new HashSet<TAB_ProdutosGrupos>();
			this.TAB_RegrasEnvioDocumentosProdutosGrupos = new HashSet<TAB_RegrasEnvioDocumentosProdutosGrupos>();
			this.TAB_RegrasPromocoes = new HashSet<TAB_RegrasPromocoes>();
		}

		public int Cod { get; set; }
		public decimal? PercentualDescontoMaximo { get; set; }
		public decimal? PercentualCorrecaoPrecos { get; set; }
		/// <summary>
		/// Null marks a top-level group. AjustaNivel reads the parent's Nivel through this key. For
		/// example, a parent with Nivel "3." and a group with Cod 12 give "3.12.", while a group
		/// with no parent gets "12.".
		/// </summary>
		public int? CodGrupoPai { get; set; }
		public int? CodAgendamentoEntregaTiposPadrao { get; set; }

		public virtual TAB_AgendamentoEntregaTipos TAB_AgendamentoEntregaTipos_Padrao { get; set; }
		public virtual TAB_ProdutosGrupos TAB_ProdutosGrupos_GrupoPai { get; set; }
		public virtual ICollection<TAB_CulturasGrupos> TAB_CulturasGrupos { get; set; }
		public virtual ICollection<TAB_EcommerceCategorias> TAB_EcommerceCategorias { get; set; }
		public virtual ICollection<TAB_GruposAprovacoes> TAB_GruposAprovacoes { get; set; }
		public virtual ICollection<TAB_Produtos> TAB_Produtos { get; set; }
		/// <summary>
		/// The children of this group, found through their own CodGrupoPai.
		/// </summary>
		public virtual ICollection<TAB_ProdutosGrupos> TAB_ProdutosGrupos_GruposFilhos { get; set; }
		public virtual ICollection<TAB_RegrasEnvioDocumentosProdutosGrupos> TAB_RegrasEnvioDocumentosProdutosGrupos { get; set; }
		public virtual ICollection<TAB_RegrasPromocoes> TAB_RegrasPromocoes { get; set; }
	}
}
