/*
 * A loyalty points row for a customer, optionally tied to a note. Pontos and PontosRetirados are
 * separate nullable decimals, so Pontos - PontosRetirados evaluates to null if either one is null.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ClientesPontosFidelidade
	{
		public int Cod { get; set; }
		public decimal? Pontos { get; set; }
		public decimal? PontosRetirados { get; set; }
		public int? CodClientes { get; set; }
		public int? CodNotas { get; set; }

		public virtual TAB_Clientes TAB_Clientes { get; set; }
		public virtual TAB_Notas TAB_Notas { get; set; }
	}
}
