/*
 * Entity pairing a store configuration with a company; both keys are required. The Integrar* flags
 * in its .ECommerce half live on this same row.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ECommerceEmpresasEstoquePortal
	{
		public int Cod { get; set; }
		public int CodEmpresas { get; set; }
		public int CodECommerce { get; set; }

		public virtual TAB_ECommerce TAB_ECommerce { get; set; }
		public virtual TAB_Empresas TAB_Empresas { get; set; }
	}
}
