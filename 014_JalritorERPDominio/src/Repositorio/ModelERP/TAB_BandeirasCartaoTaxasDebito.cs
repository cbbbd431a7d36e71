/*
 * Entity whose only mapped member in this part is its key Cod.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_BandeirasCartaoTaxasDebito
	{
		public int Cod { get; set; }
	}
}
