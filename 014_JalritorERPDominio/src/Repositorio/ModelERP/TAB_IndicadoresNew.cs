// Entity class written from its map (TAB_IndicadoresNewMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_IndicadoresNew
	{
		public TAB_IndicadoresNew()
		{
			this.TAB_IndicadoresNewCondicoes = new HashSet<TAB_IndicadoresNewCondicoes>();
			this.TAB_IndicadoresNewMetas = new HashSet<TAB_IndicadoresNewMetas>();
			this.TAB_IndicadoresNewParametrosConsultaSQL = new HashSet<TAB_IndicadoresNewParametrosConsultaSQL>();
			this.TAB_IndicadoresNewUsuarios = new HashSet<TAB_IndicadoresNewUsuarios>();
		}

		public int Cod { get; set; }
		public decimal? LimiarInferior { get; set; }
		public decimal? LimiarSuperior { get; set; }
		public int? CodFinanceiroDre { get; set; }
		public int CodIndicadoresNewDashboards { get; set; }
		public int CodUsuariosCriador { get; set; }
		public int? CodIndicadoresNewRepositorioMetas { get; set; }

		public virtual TAB_FinanceiroDre TAB_FinanceiroDre { get; set; }
		public virtual TAB_IndicadoresNewDashboards TAB_IndicadoresNewDashboards { get; set; }
		public virtual TAB_IndicadoresNewRepositorioMetas TAB_IndicadoresNewRepositorioMetas { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
		public virtual ICollection<TAB_IndicadoresNewCondicoes> TAB_IndicadoresNewCondicoes { get; set; }
		public virtual ICollection<TAB_IndicadoresNewMetas> TAB_IndicadoresNewMetas { get; set; }
		public virtual ICollection<TAB_IndicadoresNewParametrosConsultaSQL> TAB_IndicadoresNewParametrosConsultaSQL { get; set; }
		public virtual ICollection<TAB_IndicadoresNewUsuarios> TAB_IndicadoresNewUsuarios { get; set; }
	}
}
