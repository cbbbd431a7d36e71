/*
 * Entity row of a goal for one indicator. AgrupamentoValor is nullable, so a goal row can exist
 * without a value.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_IndicadoresNewMetas
	{
		public int Cod { get; set; }
		public decimal? AgrupamentoValor { get; set; }
		public int CodIndicadoresNew { get; set; }

		public virtual TAB_IndicadoresNew TAB_IndicadoresNew { get; set; }
	}
}
