/*
 * Entity Framework entity tying a cancellation status row to its TAB_ECommerce; another partial
 * adds its fields and Validar.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_EcommerceStatusCancelamento
	{
		public int Cod { get; set; }
		public int CodEcommerce { get; set; }

		public virtual TAB_ECommerce TAB_ECommerce { get; set; }
	}
}
