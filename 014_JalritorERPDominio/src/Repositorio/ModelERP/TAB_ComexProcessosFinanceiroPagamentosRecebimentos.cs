// Entity class written from its map (TAB_ComexProcessosFinanceiroPagamentosRecebimentosMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public class TAB_ComexProcessosFinanceiroPagamentosRecebimentos
	{
		public decimal? Valor { get; set; }
		public decimal? Taxa { get; set; }
		public decimal? ValorRS { get; set; }
	}
}
