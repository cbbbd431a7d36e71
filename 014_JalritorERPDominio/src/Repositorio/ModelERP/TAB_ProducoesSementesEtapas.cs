/*
 * Entity for a seed production stage with the item-stage rows that use it; the constructor keeps
 * that collection non-null.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProducoesSementesEtapas
	{
		public TAB_ProducoesSementesEtapas()
		{
			this.TAB_ProducoesSementesItensEtapas = new HashSet<TAB_ProducoesSementesItensEtapas>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_ProducoesSementesItensEtapas> TAB_ProducoesSementesItensEtapas { get; set; }
	}
}
