/*
 * Entity row of one grouping inside a goal repository. It is identified by the integer
 * TipoAgrupamento and owns the goal values filed under it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_IndicadoresNewRepositorioMetasAgrupamentos
	{
		public TAB_IndicadoresNewRepositorioMetasAgrupamentos()
		{
			this.TAB_IndicadoresNewRepositorioMetasValores = new HashSet<TAB_IndicadoresNewRepositorioMetasValores>();
		}

		public int Cod { get; set; }
		public int CodIndicadoresNewRepositorioMetas { get; set; }
		/// <summary>
		/// On insert, the validation in this class's other part rejects a second grouping with the
		/// same TipoAgrupamento in the same repository.
		/// </summary>
		public int TipoAgrupamento { get; set; }

		public virtual TAB_IndicadoresNewRepositorioMetas TAB_IndicadoresNewRepositorioMetas { get; set; }
		public virtual ICollection<TAB_IndicadoresNewRepositorioMetasValores> TAB_IndicadoresNewRepositorioMetasValores { get; set; }
	}
}
