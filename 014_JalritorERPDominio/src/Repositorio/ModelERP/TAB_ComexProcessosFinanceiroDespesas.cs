// Entity class written from its map (TAB_ComexProcessosFinanceiroDespesasMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public class TAB_ComexProcessosFinanceiroDespesas
	{
		public decimal? Valor { get; set; }
		public int CodUsuarios { get; set; }
		public int CodComexDespesas { get; set; }

		public virtual TAB_ComexDespesas TAB_ComexDespesas { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
}
