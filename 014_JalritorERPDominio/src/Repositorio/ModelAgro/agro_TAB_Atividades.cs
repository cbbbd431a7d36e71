/*
 * Entity for an agro activity row: an optional area, five required keys (procedure, enterprise,
 * status, plot, property) with their navigations, and child collections of inputs and plots.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
	public partial class agro_TAB_Atividades
	{
		/// <summary>
		/// Both collections start empty, so children can be added to a new activity without a null
		/// check.
		/// </summary>
		public agro_TAB_Atividades()
		{
			this.agro_TAB_AtividadesInsumos = new HashSet<agro_TAB_AtividadesInsumos>();
			this.agro_TAB_AtividadesTalhoes = new HashSet<agro_TAB_AtividadesTalhoes>();
		}

		public int Cod { get; set; }
		public decimal? Area { get; set; }
		public int CodAtividadesProcedimentos { get; set; }
		public int CodEmpreendimentos { get; set; }
		public int CodAtividadesStatus { get; set; }
		public int CodTalhoes { get; set; }
		/// <summary>
		/// The five int keys cannot be null; an unset key stays 0.
		/// </summary>
		public int CodPropriedades { get; set; }

		public virtual agro_TAB_AtividadesProcedimentos agro_TAB_AtividadesProcedimentos { get; set; }
		public virtual agro_TAB_AtividadesStatus agro_TAB_AtividadesStatus { get; set; }
		public virtual agro_TAB_Empreendimentos agro_TAB_Empreendimentos { get; set; }
		public virtual agro_TAB_Propriedades agro_TAB_Propriedades { get; set; }
		public virtual agro_TAB_Talhoes agro_TAB_Talhoes { get; set; }
		public virtual ICollection<agro_TAB_AtividadesInsumos> agro_TAB_AtividadesInsumos { get; set; }
		public virtual ICollection<agro_TAB_AtividadesTalhoes> agro_TAB_AtividadesTalhoes { get; set; }
	}
}
