/*
 * Entity holding only its key Cod.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ConhecimentosTransporteNFes
	{
		public int Cod { get; set; }
	}
}
