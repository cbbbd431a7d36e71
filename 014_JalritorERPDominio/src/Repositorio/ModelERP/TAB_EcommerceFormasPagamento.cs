/*
 * Entity Framework entity for a store's payment option. This part holds its codes and references;
 * another TAB_EcommerceFormasPagamento partial adds the integration fields.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_EcommerceFormasPagamento
	{
		public int Cod { get; set; }
		/// <summary>
		/// Nullable, like CodBancos, while CodEcommerce always holds a value.
		/// </summary>
		public int? CodBandeirasCartao { get; set; }
		public int CodEcommerce { get; set; }
		public int? CodBancos { get; set; }

		public virtual TAB_Bancos TAB_Bancos { get; set; }
		public virtual TAB_BandeirasCartao TAB_BandeirasCartao { get; set; }
		public virtual TAB_ECommerce TAB_ECommerce { get; set; }
	}
}
