/*
 * Award value for one award level within one product award period; both keys are non-nullable, so
 * each row names a period and a level.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Premiacoes
	{
		public int Cod { get; set; }
		public decimal? ValorPremiacao { get; set; }
		public int CodPeriodosPremiacoesProdutos { get; set; }
		public int CodNiveisPremiacoes { get; set; }

		public virtual TAB_NiveisPremiacoes TAB_NiveisPremiacoes { get; set; }
		public virtual TAB_PeriodosPremiacoesProdutos TAB_PeriodosPremiacoesProdutos { get; set; }
	}
}
