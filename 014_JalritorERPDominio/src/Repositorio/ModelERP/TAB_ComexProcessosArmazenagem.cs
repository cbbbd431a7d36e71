/*
 * Storage charge of an import process: an optional fixed value and surcharge, the required process
 * key, and its container links, a collection started empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ComexProcessosArmazenagem
	{
		public TAB_ComexProcessosArmazenagem()
		{
			this.TAB_ComexProcessosArmazenagemContainer = new HashSet<TAB_ComexProcessosArmazenagemContainer>();
		}

		public int Cod { get; set; }
		public decimal? ValorFixo { get; set; }
		public decimal? Acrescimo { get; set; }
		public int CodComexProcessos { get; set; }

		public virtual TAB_ComexProcessos TAB_ComexProcessos { get; set; }
		public virtual ICollection<TAB_ComexProcessosArmazenagemContainer> TAB_ComexProcessosArmazenagemContainer { get; set; }
	}
}
