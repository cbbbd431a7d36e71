// Entity class written from its map (TAB_FinanceiroTitulosRenegociacaoTitulosMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_FinanceiroTitulosRenegociacaoTitulos
	{
		public int Cod { get; set; }
		public decimal? Valor { get; set; }
	}
}
