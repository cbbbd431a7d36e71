/*
 * Lot quantity row under a production component; the component key is nullable, so a row may stand
 * unlinked.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProducoesComponentesLote
	{
		public int Cod { get; set; }
		public decimal? Quantidade { get; set; }
		public int? CodProducoesComponentes { get; set; }

		public virtual TAB_ProducoesComponentes TAB_ProducoesComponentes { get; set; }
	}
}
