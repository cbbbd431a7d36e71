/*
 * Input row of a seed production with its lot, quantity and discarded quantity; the production key
 * is nullable.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProducoesSementesInsumos
	{
		public int Cod { get; set; }
		public string Lote { get; set; }
		public decimal? Quantidade { get; set; }
		public decimal? QuantidadeDescarte { get; set; }
		public int? CodProducoesSementes { get; set; }

		public virtual TAB_ProducoesSementes TAB_ProducoesSementes { get; set; }
	}
}
