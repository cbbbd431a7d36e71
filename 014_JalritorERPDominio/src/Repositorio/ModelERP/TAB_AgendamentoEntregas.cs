/*
 * Delivery schedule entity that belongs to one pre-sale and one schedule type, both through
 * required codes, and owns its item rows, a set the constructor starts empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_AgendamentoEntregas
	{
		public TAB_AgendamentoEntregas()
		{
			this.TAB_AgendamentoEntregaItens = new HashSet<TAB_AgendamentoEntregaItens>();
		}

		public int Cod { get; set; }
		public int CodPreVendas { get; set; }
		public int CodAgendamentoEntregaTipos { get; set; }

		public virtual TAB_AgendamentoEntregaTipos TAB_AgendamentoEntregaTipos { get; set; }
		public virtual TAB_PreVenda TAB_PreVenda { get; set; }
		public virtual ICollection<TAB_AgendamentoEntregaItens> TAB_AgendamentoEntregaItens { get; set; }
	}
}
