/*
 * Entity row of an NCM code with its federal, import, state and municipal tax rates and its
 * last-change date, all nullable. A missing rate stays null rather than zero.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_NCM
	{
		public int Cod { get; set; }
		public DateTime? DataUltimaAlteracao { get; set; }
		public decimal? AliquotaFederal { get; set; }
		public decimal? AliquotaFederalImportacao { get; set; }
		public decimal? AliquotaEstadual { get; set; }
		public decimal? AliquotaMunicipal { get; set; }
	}
}
