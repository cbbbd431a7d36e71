/*
 * Entity linking two notes. CodNotas and CodNotaOrigem both point at TAB_Notas, whose two inverse
 * sets see the link from each side.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_NotasReferenciadas
	{
		/// <summary>
		/// Empty set, so freight allocations can be attached before saving.
		/// </summary>
		public TAB_NotasReferenciadas()
		{
			this.TAB_NotasItensRateioFreteCTe = new HashSet<TAB_NotasItensRateioFreteCTe>();
		}

		public int Cod { get; set; }
		public int? CodUsuarios { get; set; }
		public int? CodNotas { get; set; }
		public int? CodNotaOrigem { get; set; }

		public virtual TAB_Notas TAB_Notas { get; set; }
		public virtual TAB_Notas TAB_Notas_Origem { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
		public virtual ICollection<TAB_NotasItensRateioFreteCTe> TAB_NotasItensRateioFreteCTe { get; set; }
	}
}
