/*
 * Entity linking one customer to one route stop: its key, the required CodClientes and
 * CodRotasPontos, and navigation to both rows.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelFrota
{
	public partial class frota_TAB_Rotas_PontosClientes
	{
		public int Cod { get; set; }
		public int CodClientes { get; set; }
		public int CodRotasPontos { get; set; }

		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Clientes TAB_Clientes { get; set; }
		public virtual frota_TAB_Rotas_Pontos frota_TAB_Rotas_Pontos { get; set; }
	}
}
