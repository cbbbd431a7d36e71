/*
 * Entity tying a pre-sale item row to a TAB_CamposEspecificos entry through an optional key.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_PreVendaItensCamposEspecificos
	{
		public int Cod { get; set; }
		public int? CodCamposEspecificos { get; set; }

		public virtual TAB_CamposEspecificos TAB_CamposEspecificos { get; set; }
	}
}
