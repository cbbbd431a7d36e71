/*
 * Test user entity of a store configuration; Usuario and Senha are in its .ECommerce half.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ECommerceUsuariosTeste
	{
		public int Cod { get; set; }
		public int CodECommerce { get; set; }

		public virtual TAB_ECommerce TAB_ECommerce { get; set; }
	}
}
