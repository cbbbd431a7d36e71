/*
 * Entity linking a plot to an activity, with its own optional area.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
	public partial class agro_TAB_AtividadesTalhoes
	{
		public int Cod { get; set; }
		public decimal? Area { get; set; }
		public int CodTalhoes { get; set; }
		/// <summary>
		/// Nullable, unlike CodTalhoes, which Validar requires to be above zero.
		/// </summary>
		public int? CodAtividades { get; set; }

		public virtual agro_TAB_Atividades agro_TAB_Atividades { get; set; }
		public virtual agro_TAB_Talhoes agro_TAB_Talhoes { get; set; }
	}
}
