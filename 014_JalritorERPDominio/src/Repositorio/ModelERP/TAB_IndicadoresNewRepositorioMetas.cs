/*
 * Entity row of a goal repository. This part holds only its key plus three child collections: the
 * indicators that use it, its groupings and its goal values.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_IndicadoresNewRepositorioMetas
	{
		/// <summary>
		/// The three collections start empty, so groupings and values can be added before the first
		/// save. FonteDados and TipoAgrupamento are declared in the class's other part.
		/// </summary>
		public TAB_IndicadoresNewRepositorioMetas()
		{
			this.TAB_IndicadoresNew = new HashSet<TAB_IndicadoresNew>();
			this.TAB_IndicadoresNewRepositorioMetasAgrupamentos = new HashSet<TAB_IndicadoresNewRepositorioMetasAgrupamentos>();
			this.TAB_IndicadoresNewRepositorioMetasValores = new HashSet<TAB_IndicadoresNewRepositorioMetasValores>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_IndicadoresNew> TAB_IndicadoresNew { get; set; }
		public virtual ICollection<TAB_IndicadoresNewRepositorioMetasAgrupamentos> TAB_IndicadoresNewRepositorioMetasAgrupamentos { get; set; }
		public virtual ICollection<TAB_IndicadoresNewRepositorioMetasValores> TAB_IndicadoresNewRepositorioMetasValores { get; set; }
	}
}
