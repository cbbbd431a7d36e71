/*
 * One credit limit record per row: the limit value, an optional Validade date, and the customer
 * and user it belongs to. Both keys are non-nullable ints.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ClientesLimiteCreditoHistorico
	{
		public int Cod { get; set; }
		public decimal? LimiteCredito { get; set; }
		public DateTime? Validade { get; set; }
		public int CodClientes { get; set; }
		public int CodUsuarios { get; set; }

		public virtual TAB_Clientes TAB_Clientes { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
}
