/*
 * Label printer entity whose constructor starts its set of user links empty, so a new printer
 * accepts added TAB_EtiquetasImpressao rows without a null check.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_EtiquetasImpressoras
	{
		public TAB_EtiquetasImpressoras()
		{
			this.TAB_EtiquetasImpressao = new HashSet<TAB_EtiquetasImpressao>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_EtiquetasImpressao> TAB_EtiquetasImpressao { get; set; }
	}
}
