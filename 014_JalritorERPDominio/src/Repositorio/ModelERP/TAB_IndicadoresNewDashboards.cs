/*
 * Entity row of a dashboard created by the user in CodUsuariosCriador. It holds eight collections
 * of rows that point back to it through CodIndicadoresNewDashboards: indicators, filters, filter
 * configurations, order, texts, shared users, TAB_IndicadoresNewUsuarios rows and custom filter
 * parameters.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_IndicadoresNewDashboards
	{
		/// <summary>
		/// Each of the eight collections starts as an empty HashSet, so a new dashboard can be
		/// enumerated or take child rows before it is saved, with no null checks.
		/// </summary>
		public TAB_IndicadoresNewDashboards()
		{
			this.TAB_FiltrosParametrosPersonalizados = new HashSet<TAB_FiltrosParametrosPersonalizados>();
			this.TAB_IndicadoresNew = new HashSet<TAB_IndicadoresNew>();
			this.TAB_IndicadoresNewDashboardsFiltros = new HashSet<TAB_IndicadoresNewDashboardsFiltros>();
			this.TAB_IndicadoresNewDashboardsFiltrosConfiguracoes = new HashSet<TAB_IndicadoresNewDashboardsFiltrosConfiguracoes>();
			this.TAB_IndicadoresNewDashboardsOrdem = new HashSet<TAB_IndicadoresNewDashboardsOrdem>();
			this.TAB_IndicadoresNewDashboardsTextos = new HashSet<TAB_IndicadoresNewDashboardsTextos>();
			this.TAB_IndicadoresNewDashboardsUsuarios = new HashSet<TAB_IndicadoresNewDashboardsUsuarios>();
			this.TAB_IndicadoresNewUsuarios = new HashSet<TAB_IndicadoresNewUsuarios>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// This is the only user key on the dashboard itself. It is a non-nullable int, so a
		/// dashboard row can't leave its creator null.
		/// </summary>
		public int CodUsuariosCriador { get; set; }

		/// <summary>
		/// Virtual, like every navigation in these entities, so Entity Framework can load it lazily
		/// through a proxy the first time it is read.
		/// </summary>
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
		public virtual ICollection<TAB_FiltrosParametrosPersonalizados> TAB_FiltrosParametrosPersonalizados { get; set; }
		public virtual ICollection<TAB_IndicadoresNew> TAB_IndicadoresNew { get; set; }
		public virtual ICollection<TAB_IndicadoresNewDashboardsFiltros> TAB_IndicadoresNewDashboardsFiltros { get; set; }
		public virtual ICollection<TAB_IndicadoresNewDashboardsFiltrosConfiguracoes> TAB_IndicadoresNewDashboardsFiltrosConfiguracoes { get; set; }
		public virtual ICollection<TAB_IndicadoresNewDashboardsOrdem> TAB_IndicadoresNewDashboardsOrdem { get; set; }
		public virtual ICollection<TAB_IndicadoresNewDashboardsTextos> TAB_IndicadoresNewDashboardsTextos { get; set; }
		public virtual ICollection<TAB_IndicadoresNewDashboardsUsuarios> TAB_IndicadoresNewDashboardsUsuarios { get; set; }
		public virtual ICollection<TAB_IndicadoresNewUsuarios> TAB_IndicadoresNewUsuarios { get; set; }
	}
}
