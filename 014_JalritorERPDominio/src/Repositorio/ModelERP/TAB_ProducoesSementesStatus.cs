/*
 * Entity Framework row whose constructor starts TAB_ProducoesSementes as an empty HashSet, so a
 * new status can gather rows before saving.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProducoesSementesStatus
	{
		public TAB_ProducoesSementesStatus()
		{
			this.TAB_ProducoesSementes = new HashSet<TAB_ProducoesSementes>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_ProducoesSementes> TAB_ProducoesSementes { get; set; }
	}
}
