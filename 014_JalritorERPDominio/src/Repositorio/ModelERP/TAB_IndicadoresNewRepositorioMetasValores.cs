/*
 * Entity row of one goal value in a repository, optionally under a grouping. It is labelled by
 * CodAgrupamento and DescricaoAgrupamento and bounded by an optional date range.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_IndicadoresNewRepositorioMetasValores
	{
		public int Cod { get; set; }
		public decimal? ValorMeta { get; set; }
		/// <summary>
		/// This key is nullable while the repository key below is required, so a value can sit in a
		/// repository without any grouping.
		/// </summary>
		public int? CodIndicadoresNewRepositorioMetasAgrupamentos { get; set; }
		public int CodIndicadoresNewRepositorioMetas { get; set; }
		public int? CodAgrupamentosValores { get; set; }
		public string CodAgrupamento { get; set; }
		public string DescricaoAgrupamento { get; set; }
		public DateTime? DataInicial { get; set; }
		public DateTime? DataFinal { get; set; }

		public virtual TAB_IndicadoresNewRepositorioMetas TAB_IndicadoresNewRepositorioMetas { get; set; }
		public virtual TAB_IndicadoresNewRepositorioMetasAgrupamentos TAB_IndicadoresNewRepositorioMetasAgrupamentos { get; set; }
	}
}
