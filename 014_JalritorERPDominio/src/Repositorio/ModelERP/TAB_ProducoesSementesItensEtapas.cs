/*
 * Entity Framework row with a Tipo text and a nullable Quantidade, tied by two nullable int codes
 * and two virtual references to a TAB_ProducoesSementesEtapas and a TAB_ProducoesSementesItens, so
 * either link may be absent.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProducoesSementesItensEtapas
	{
		public int Cod { get; set; }
		public string Tipo { get; set; }
		public decimal? Quantidade { get; set; }
		public int? CodProducoesSementesEtapas { get; set; }
		public int? CodProducoesSementesItens { get; set; }

		public virtual TAB_ProducoesSementesEtapas TAB_ProducoesSementesEtapas { get; set; }
		public virtual TAB_ProducoesSementesItens TAB_ProducoesSementesItens { get; set; }
	}
}
