/*
 * Delivery record of a service-order product line, with the required line key and a required user
 * key, each with its navigation.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_OrdensServicosNewProdutosEntregas
	{
		public int Cod { get; set; }
		public int CodOrdensServicosNewProdutos { get; set; }
		public int CodUsuarios { get; set; }

		public virtual TAB_OrdensServicosNewProdutos TAB_OrdensServicosNewProdutos { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
}
