/*
 * Entity Framework entity for a seed treatment, exposing the additive-term lots and treatment rows
 * that refer to it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_SementesTratamentos
	{
		public TAB_SementesTratamentos()
		{
			// Both sets start empty, not null, on a new instance.
			this.TAB_SementesTermoAditivoLotes = new HashSet<TAB_SementesTermoAditivoLotes>();
			this.TAB_TratamentosSementes = new HashSet<TAB_TratamentosSementes>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_SementesTermoAditivoLotes> TAB_SementesTermoAditivoLotes { get; set; }
		public virtual ICollection<TAB_TratamentosSementes> TAB_TratamentosSementes { get; set; }
	}
}
