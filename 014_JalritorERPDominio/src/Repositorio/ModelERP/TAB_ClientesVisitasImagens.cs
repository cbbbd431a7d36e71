/*
 * Generated half of the visit image entity: its key, optional coordinates, and the visit it
 * belongs to, both as a key and as a navigation.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ClientesVisitasImagens
	{
		public int Cod { get; set; }
		public decimal? Latitude { get; set; }
		public decimal? Longitude { get; set; }
		public int CodClientesVisitas { get; set; }

		public virtual TAB_ClientesVisitas TAB_ClientesVisitas { get; set; }
	}
}
