/*
 * Links a single grid cell (TAB_ProdutosGradeTipo) to a store (TAB_ECommerce); both keys are
 * non-nullable, so each row names exactly one of each.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProdutosECommerceGradeTipo
	{
		public int Cod { get; set; }
		public int CodEcommerce { get; set; }
		public int CodProdutosGradeTipo { get; set; }

		public virtual TAB_ECommerce TAB_ECommerce { get; set; }
		public virtual TAB_ProdutosGradeTipo TAB_ProdutosGradeTipo { get; set; }
	}
}
