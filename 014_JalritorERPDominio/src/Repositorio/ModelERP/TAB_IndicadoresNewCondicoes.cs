/*
 * Entity row of one condition attached to a TAB_IndicadoresNew, stored as an integer Chave paired
 * with a string Valor.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_IndicadoresNewCondicoes
	{
		public int Cod { get; set; }
		public int CodIndicadoresNew { get; set; }
		public int Chave { get; set; }
		public string Valor { get; set; }

		public virtual TAB_IndicadoresNew TAB_IndicadoresNew { get; set; }
	}
}
