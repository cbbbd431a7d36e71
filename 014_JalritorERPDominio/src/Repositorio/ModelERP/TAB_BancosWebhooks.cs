/*
 * Webhook registration belonging to exactly one bank account through the required CodBancos key.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_BancosWebhooks
	{
		public int Cod { get; set; }
		public int CodBancos { get; set; }

		public virtual TAB_Bancos TAB_Bancos { get; set; }
	}
}
