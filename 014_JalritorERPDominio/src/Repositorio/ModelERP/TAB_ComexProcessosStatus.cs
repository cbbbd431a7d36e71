/*
 * Status of an import process, with the processes in that status; processes hold this key as int?,
 * so a process may have no status.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ComexProcessosStatus
	{
		public TAB_ComexProcessosStatus()
		{
			this.TAB_ComexProcessos = new HashSet<TAB_ComexProcessos>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_ComexProcessos> TAB_ComexProcessos { get; set; }
	}
}
