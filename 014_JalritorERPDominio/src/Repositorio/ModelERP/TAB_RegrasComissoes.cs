/*
 * Maps a commission rule with nullable start and end values, a nullable commission percentage and
 * an optional operation-nature key with its navigation property.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_RegrasComissoes
	{
		public int Cod { get; set; }
		public decimal? ValorInicial { get; set; }
		public decimal? ValorFinal { get; set; }
		public decimal? PercentualComissao { get; set; }
		public int? CodNaturezaOperacao { get; set; }

		public virtual TAB_NaturezaOperacao TAB_NaturezaOperacao { get; set; }
	}
}
