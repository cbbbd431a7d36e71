/*
 * Holds the key Cod and an optional decimal Valor of one TAB_FuncionariosFlex row.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_FuncionariosFlex
	{
		public int Cod { get; set; }
		public decimal? Valor { get; set; }
	}
}
