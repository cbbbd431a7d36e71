/*
 * Delivery schedule type entity referenced by delivery schedules and product groups; the
 * constructor starts both sets empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_AgendamentoEntregaTipos
	{
		public TAB_AgendamentoEntregaTipos()
		{
			this.TAB_AgendamentoEntregas = new HashSet<TAB_AgendamentoEntregas>();
			this.TAB_ProdutosGrupos = new HashSet<TAB_ProdutosGrupos>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_AgendamentoEntregas> TAB_AgendamentoEntregas { get; set; }
		public virtual ICollection<TAB_ProdutosGrupos> TAB_ProdutosGrupos { get; set; }
	}
}
