/*
 * Joins two customers: CodClientes with the navigation TAB_Clientes, and CodClientesGrupoEconomico
 * with TAB_Clientes_Grupo. It also carries an optional ValorLimiteCredito. The class has no Cod
 * property.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ClientesGrupoEconomico
	{
		public decimal? ValorLimiteCredito { get; set; }
		public int CodClientes { get; set; }
		public int CodClientesGrupoEconomico { get; set; }

		public virtual TAB_Clientes TAB_Clientes { get; set; }
		public virtual TAB_Clientes TAB_Clientes_Grupo { get; set; }
	}
}
