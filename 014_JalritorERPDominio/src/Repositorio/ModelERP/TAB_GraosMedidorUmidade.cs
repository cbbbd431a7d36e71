/*
 * Holds a moisture meter's key and the percentage rows and scales that point at it; either kind of
 * row blocks the meter's deletion.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_GraosMedidorUmidade
	{
		public TAB_GraosMedidorUmidade()
		{
			// Both collections start empty, so a new meter has non-null collections.
			this.TAB_GraosBalanca = new HashSet<TAB_GraosBalanca>();
			this.TAB_GraosMedidorUmidadePercentuais = new HashSet<TAB_GraosMedidorUmidadePercentuais>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_GraosBalanca> TAB_GraosBalanca { get; set; }
		public virtual ICollection<TAB_GraosMedidorUmidadePercentuais> TAB_GraosMedidorUmidadePercentuais { get; set; }
	}
}
