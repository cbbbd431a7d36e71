/*
 * Lot row under a production (TAB_Producao) with an optional user link; both keys are nullable.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProducaoLote
	{
		public int Cod { get; set; }
		public int? CodProducao { get; set; }
		public int? CodUsuarios { get; set; }

		public virtual TAB_Producao TAB_Producao { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
}
