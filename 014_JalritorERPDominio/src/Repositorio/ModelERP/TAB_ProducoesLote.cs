/*
 * Lot quantity row under a production, linked through the nullable CodProducoes key.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProducoesLote
	{
		public int Cod { get; set; }
		public decimal? Quantidade { get; set; }
		public int? CodProducoes { get; set; }

		public virtual TAB_Producoes TAB_Producoes { get; set; }
	}
}
