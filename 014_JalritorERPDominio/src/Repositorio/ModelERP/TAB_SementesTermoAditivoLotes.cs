/*
 * Entity Framework entity for one lot of a seed additive term, holding the lot's original and new
 * package weights, both of which may be empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_SementesTermoAditivoLotes
	{
		public int Cod { get; set; }
		public decimal? PesoEmbalagemOriginal { get; set; }
		public decimal? PesoEmbalagemNovo { get; set; }
		public int CodTermoAditivo { get; set; }
		/// <summary>
		/// Nullable, so a lot may have no seed treatment.
		/// </summary>
		public int? CodSementesTratamentos { get; set; }

		public virtual TAB_SementesTermoAditivo TAB_SementesTermoAditivo { get; set; }
		public virtual TAB_SementesTratamentos TAB_SementesTratamentos { get; set; }
	}
}
