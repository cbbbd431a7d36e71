/*
 * Entity holding its key and the contracts that point to it. The collection starts empty, so a new
 * instance never has a null collection.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ContratosModelos
	{
		public TAB_ContratosModelos()
		{
			this.TAB_Contratos = new HashSet<TAB_Contratos>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_Contratos> TAB_Contratos { get; set; }
	}
}
