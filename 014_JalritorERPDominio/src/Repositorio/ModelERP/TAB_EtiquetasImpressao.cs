/*
 * Entity row linking one user (CodUsuarios) to one label printer (CodEtiquetasImpressoras), with
 * both related rows reachable through virtual navigation properties.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_EtiquetasImpressao
	{
		public int Cod { get; set; }
		public int CodUsuarios { get; set; }
		public int CodEtiquetasImpressoras { get; set; }

		public virtual TAB_EtiquetasImpressoras TAB_EtiquetasImpressoras { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
}
