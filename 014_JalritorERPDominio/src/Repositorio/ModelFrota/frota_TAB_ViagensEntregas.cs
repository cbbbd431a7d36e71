/*
 * Entity of a trip delivery: optional discount, freight, received, commission base and commission
 * percentage values, and an optional CodViagens to its trip.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelFrota
{
	public partial class frota_TAB_ViagensEntregas
	{
		public int Cod { get; set; }
		public decimal? ValorDesconto { get; set; }
		public decimal? ValorFrete { get; set; }
		public decimal? ValorRecebido { get; set; }
		public decimal? BaseCalculoComissao { get; set; }
		public decimal? PercentualComissao { get; set; }
		public int? CodViagens { get; set; }

		public virtual frota_TAB_Viagens frota_TAB_Viagens { get; set; }
	}
}
