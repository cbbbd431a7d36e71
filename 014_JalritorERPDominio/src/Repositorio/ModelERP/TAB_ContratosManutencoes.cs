/*
 * Entity row for a change to a contract, with ValorAnterior and ValorAtual both nullable and
 * CodMotivos required. CodUsuarios is optional, so TAB_Usuarios can be null even once it is
 * loaded.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ContratosManutencoes
	{
		public int Cod { get; set; }
		public decimal? ValorAnterior { get; set; }
		public decimal? ValorAtual { get; set; }
		public int? CodUsuarios { get; set; }
		public int CodContratos { get; set; }
		public int CodMotivos { get; set; }

		public virtual TAB_Contratos TAB_Contratos { get; set; }
		public virtual TAB_Motivos TAB_Motivos { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
}
