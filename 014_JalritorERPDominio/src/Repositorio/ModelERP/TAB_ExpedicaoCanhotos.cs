/*
 * Entity row bound through the required CodExpedicao key to exactly one TAB_Expedicao, reachable
 * via its virtual navigation.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ExpedicaoCanhotos
	{
		public int Cod { get; set; }
		public int CodExpedicao { get; set; }

		public virtual TAB_Expedicao TAB_Expedicao { get; set; }
	}
}
