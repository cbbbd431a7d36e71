/*
 * Entity Framework row with a Cod and a TAB_Producoes collection that the constructor creates
 * empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProducoesStatus
	{
		public TAB_ProducoesStatus()
		{
			this.TAB_Producoes = new HashSet<TAB_Producoes>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_Producoes> TAB_Producoes { get; set; }
	}
}
